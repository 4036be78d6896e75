#!/bin/bash
# Start command of the desktop wizard under Mono:  stubs/start-wizard.sh [project.sdproj]
# - records MDAC 2.8 in Mono's machine registry (the welcome step reads
#   HKLM\SOFTWARE\Microsoft\DataAccess FullInstallVer); Mono keeps that registry under
#   /etc/mono/registry (or MONO_REGISTRY_PATH), keys as lower-case folders, values in values.xml;
#   where /etc/mono is not writable it uses ~/.mono/machine-registry through MONO_REGISTRY_PATH;
# - sets MONO_IOMAP=all for the code's backslash paths, and FONTCONFIG_FILE to fonts.conf here
#   (the forms' Microsoft Sans Serif drawn with a font of about its widths);
# - starts Xvfb on :99 when there is no DISPLAY;
# - starts the SQL Server stand-in (stubs/sqlserver, data in its data/ folder) when nothing answers
#   on 127.0.0.1:1433, and names its NTLM user file for Windows logins (NTLM_USER_FILE);
# - puts stubs/wrappers first on PATH: notepad.exe and explorer.exe over Debian's mousepad and pcmanfm.
here=$(cd "$(dirname "$0")" && pwd)
exe=${WIZARD_EXE:-$here/../002_CYVETOSQLDeployWindowsUI/src/bin/Debug/CYVETO.SQLDeploy.WindowsUI.exe}
key=${MONO_REGISTRY_PATH:-/etc/mono/registry}/LocalMachine/software/microsoft/dataaccess
if ! mkdir -p "$key" 2>/dev/null; then
  export MONO_REGISTRY_PATH="$HOME/.mono/machine-registry"
  key=$MONO_REGISTRY_PATH/LocalMachine/software/microsoft/dataaccess
  mkdir -p "$key"
fi
[ -f "$key/values.xml" ] || printf '<values>\n<value name="FullInstallVer" type="string">2.81.1117.0</value>\n</values>\n' >"$key/values.xml"
export MONO_IOMAP=all FONTCONFIG_FILE="$here/fonts.conf" PATH="$here/wrappers:$PATH"
export NTLM_USER_FILE="${NTLM_USER_FILE:-$here/sqlserver/ntlm_users}"
if ! (exec 3<>/dev/tcp/127.0.0.1/1433) 2>/dev/null; then
  python3 "$here/sqlserver/server.py" >/dev/null 2>&1 &
  sleep 1
fi
if [ -z "${DISPLAY:-}" ]; then
  Xvfb :99 -screen 0 1024x768x24 >/dev/null 2>&1 &
  export DISPLAY=:99
  sleep 1
fi
exec mono "$exe" "$@"

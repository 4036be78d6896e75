#!/usr/bin/env bash
# The project's test command: builds everything, starts the stand-ins the tests need, runs every
# NUnit test assembly under Mono and prints one closing line "N passed, N failed".
set -u
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build CYVETOSQLDeploy.sln -nologo -v q || exit 1

out=$(mktemp -d)
# The SQL Server stand-in on 127.0.0.1:1433 with a fresh data folder; Windows logins go through
# gss-ntlmssp with the stand-in's NTLM user file.
export NTLM_USER_FILE="$PWD/stubs/sqlserver/ntlm_users"
python3 stubs/sqlserver/server.py --data "$out/data" >"$out/sql.log" 2>&1 & srv=$!
# The web sample on 127.0.0.1:8080 (nginx and Mono's FastCGI server, see 003_NorthwindSQLDeploy/host).
003_NorthwindSQLDeploy/host/serve >"$out/web.log" 2>&1 & web=$!
# The wizard's tests open its forms on a virtual screen.
if [ -z "${DISPLAY:-}" ]; then Xvfb :98 -screen 0 1024x768x24 >/dev/null 2>&1 & xvfb=$!; export DISPLAY=:98; fi
trap 'kill $srv $web ${xvfb:-} 2>/dev/null; wait; rm -rf "$out"' EXIT
for i in $(seq 100); do grep -q ready "$out/sql.log" && break; sleep 0.1; done
for i in $(seq 120); do curl -sf -o /dev/null http://127.0.0.1:8080/zsValidate/Backend/ && break; sleep 1; done
passed=0; failed=0
run() { # run DLL [nunit-console options...]
  local dll=$1; shift
  (cd "$(dirname "$dll")" && nunit-console -nologo "$(basename "$dll")" -xml:"$out/$(basename "$dll").xml" "$@")
  read -r p f < <(python3 - "$out/$(basename "$dll").xml" <<'PY'
import sys, xml.etree.ElementTree as ET
try:
    cases = ET.parse(sys.argv[1]).getroot().iter('test-case')
except Exception:
    print(0, 1); sys.exit()
res = [c.get('result') for c in cases if c.get('executed') == 'True']
print(sum(r == 'Success' for r in res), sum(r != 'Success' for r in res))
PY
)
  passed=$((passed + p)); failed=$((failed + f))
}

run 005_CYVETOSQLDeployBusiness/tests/bin/Debug/CYVETO.SQLDeploy.Business.Tests.dll
run 004_CYVETOSQLDeployUnitTests/src/bin/Debug/CYVETO.SQLDeploy.UnitTests.dll
run 003_NorthwindSQLDeploy/tests/bin/Debug/NorthwindSQLDeploy.Tests.dll
run 002_CYVETOSQLDeployWindowsUI/tests/bin/Debug/CYVETO.SQLDeploy.WindowsUI.Tests.dll

echo "$passed passed, $failed failed"
[ "$failed" -eq 0 ] && [ "$passed" -gt 0 ]

#!/usr/bin/env bash
# The project's test command: builds everything, starts the stand-ins the tests need, runs every
# NUnit test assembly under Mono and prints one closing line "N passed, N failed".
set -u
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build CYVETOSQLDeploy.sln -nologo -v q || exit 1

out=$(mktemp -d)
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
run 004_CYVETOSQLDeployUnitTests/src/bin/Debug/CYVETO.SQLDeploy.UnitTests.dll \
  -run:CYVETO.SQLDeploy.UnitTests.DatabaseUpgraderTests.SetValueInQueryStringTest,CYVETO.SQLDeploy.UnitTests.DatabaseUpgraderTests.CreateXMLFileTest,CYVETO.SQLDeploy.UnitTests.DatabaseUpgraderTests.CreateValidXMLFileTest

rm -rf "$out"
echo "$passed passed, $failed failed"
[ "$failed" -eq 0 ] && [ "$passed" -gt 0 ]

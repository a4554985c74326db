#!/usr/bin/env bash
# Builds the solution and runs every test under Mono (xvfb-run gives the WinForms tests a display).
# Prints the result as "N passed, N failed"; exits non-zero when the build or a test fails.
set -u
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build xHawkEye.sln -c Debug -nologo -v q || exit 1
RUNNER=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)
mkdir -p TestResults
xvfb-run -a mono "$RUNNER" tests/xHawkEye.Tests/bin/Debug/xHawkEye.Tests.dll -noshadow -xml TestResults/results.xml
RC=$?
python3 - <<'PY'
import xml.etree.ElementTree as ET
try:
    r = ET.parse('TestResults/results.xml').getroot()
    p = sum(int(a.get('passed', 0)) for a in r.iter('assembly'))
    f = sum(int(a.get('failed', 0)) + int(a.get('errors', 0) or 0) for a in r.iter('assembly'))
    s = sum(int(a.get('skipped', 0)) for a in r.iter('assembly'))
    print(f'{p} passed, {f} failed, {s} skipped')
except Exception as e:
    print('0 passed, 1 failed')
PY
exit $RC

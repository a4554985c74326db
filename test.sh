#!/usr/bin/env bash
# Builds the solution and runs every test under Mono (xvfb-run gives the WinForms tests a display).
# Prints the result as "N passed, N failed"; exits non-zero when the build or a test fails.
set -u
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build xHawkEye.sln -c Debug -nologo -v q || exit 1
# The runner is copied beside the tests, so Application.StartupPath (logs, settings, downloads) is this checkout's own.
TESTBIN=tests/xHawkEye.Tests/bin/Debug
cp ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.* "$TESTBIN/" || exit 1
mkdir -p TestResults && rm -f TestResults/results.xml
# SQL Server stand-in (stubs/SqlServer, db/*.sql) on port 14330 for the database tests; stopped when this script ends.
dotnet build stubs/SqlServer/SqlServer.vbproj -nologo -v q || exit 1
if ! (echo > /dev/tcp/127.0.0.1/14330) 2>/dev/null; then dotnet stubs/SqlServer/bin/Debug/net10.0/SqlServer.dll --port 14330 --db db > TestResults/sqlserver.log 2>&1 & SQLSERVER_PID=$!; trap 'kill $SQLSERVER_PID 2>/dev/null' EXIT; fi
for i in $(seq 1 120); do (echo > /dev/tcp/127.0.0.1/14330) 2>/dev/null && break; sleep 0.5; done
xvfb-run -a -s "-screen 0 1280x1024x24 -noreset" mono "$TESTBIN/xunit.console.exe" "$TESTBIN/xHawkEye.Tests.dll" -noshadow -noappdomain -xml TestResults/results.xml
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

#!/usr/bin/env bash
# Builds the program and the tests, then runs the tests under Mono on a virtual display.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build WelnoLin.Tests.vbproj -nologo -v q
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe)
cd bin/Debug/net48
export MONO_IOMAP=all MONO_EVENTLOG_TYPE="local:$PWD/eventlog"
status=0
xvfb-run -a mono "$runner" WelnoLin.Tests.dll -parallel none -noshadow | tee xunit.out || status=$?
# the plain closing line: N passed, N failed
sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\), Skipped: \([0-9]*\).*/\1 \2 \3 \4/p' xunit.out | tail -1 |
  awk '{ printf "%d passed, %d failed, %d skipped\n", $1-$2-$3-$4, $2+$3, $4 }'
exit $status

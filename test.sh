#!/usr/bin/env bash
# Builds everything and runs the tests under Mono and Xvfb: first the library and form tests, then the
# jobs through the main window (trait Rito) in a process of their own. Usage: bash test.sh [xunit.console options]
set -o pipefail
cd "$(dirname "$0")"
dotnet build tests/CubeOffice.Tests.vbproj -c Release -v q -clp:NoSummary || exit 1
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)
export MONO_IOMAP=all
: > /tmp/cubeoffice-tests.log
rc=0
for sel in "-notrait Category=Rito" "-trait Category=Rito"; do
  xvfb-run -a -s "-screen 0 1600x1000x24" timeout 1200 mono "$runner" tests/bin/Release/net48/CubeOffice.Tests.dll \
    -noappdomain -parallel none $sel "$@" 2>&1 | tee -a /tmp/cubeoffice-tests.log || rc=1
done
exit $rc

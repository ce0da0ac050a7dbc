#!/usr/bin/env bash
# Builds everything and runs the tests under Mono and Xvfb: first the library and dialog tests, then each class
# of jobs through the main window (trait Rito) in a process of its own, so that each starts the program afresh.
# Usage: bash test.sh [xunit.console options]
set -o pipefail
cd "$(dirname "$0")"
dotnet build tests/CubeOffice.Tests.vbproj -c Release -v q -clp:NoSummary || exit 1
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)
export MONO_IOMAP=all
log=${TESTLOG:-/tmp/cubeoffice-tests.log}
: > "$log"
sel=("-notrait Category=Rito")
for c in $(grep -h -A1 'Trait("Category", "Rito")' tests/Jobs/*.vb | grep -o "Public Class \w*" | awk '{print $3}'); do
  sel+=("-trait Category=Rito -class CubeOffice.Tests.Jobs.$c")
done
rc=0
for s in "${sel[@]}"; do
  xvfb-run -a -s "-screen 0 1600x1000x24" timeout 600 mono "$runner" tests/bin/Release/net48/CubeOffice.Tests.dll \
    -noappdomain -parallel none $s "$@" 2>&1 | tee -a "$log" || rc=1
done
exit $rc

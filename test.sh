#!/usr/bin/env bash
# Builds everything and runs the tests under Mono and Xvfb. Usage: bash test.sh [xunit.console options]
set -eo pipefail
cd "$(dirname "$0")"
dotnet build tests/CubeOffice.Tests.vbproj -c Release -v q -clp:NoSummary
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)
export MONO_IOMAP=all
xvfb-run -a -s "-screen 0 1600x1000x24" mono "$runner" tests/bin/Release/net48/CubeOffice.Tests.dll -noappdomain -parallel none "$@" | tee /tmp/cubeoffice-tests.log

#!/bin/bash
# Builds the solution and runs every test assembly under Mono and Xvfb.
# The last line is "N passed, N failed"; the exit code is non-zero when the build or a test fails.
set -o pipefail
cd "$(dirname "$0")"
dotnet build TrendViewer.sln -c Release -nologo -v q -clp:ErrorsOnly || { echo "0 passed, 1 failed"; exit 1; }
RUNNER=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)
ASSEMBLIES=$(ls tests/*/bin/Release/net48/*.Tests.dll)
export MONO_IOMAP=all
xvfb-run -a mono "$RUNNER" $ASSEMBLIES -noshadow -parallel none | tee /tmp/xunit-$$.log
rc=$?
read total errors failed skipped < <(grep -oP '^\s*\S+\s+Total:\s*\K[0-9]+, Errors:\s*[0-9]+, Failed:\s*[0-9]+, Skipped:\s*[0-9]+' /tmp/xunit-$$.log \
  | tr -d ',' | awk '{t+=$1; e+=$3; f+=$5; s+=$7} END {print t+0, e+0, f+0, s+0}')
rm -f /tmp/xunit-$$.log
failed=$(( failed + errors ))
[ "$total" -gt 0 ] || failed=$(( failed + 1 ))
echo "$(( total - failed - skipped )) passed, $failed failed"
[ $rc -eq 0 ] && [ "$failed" -eq 0 ]

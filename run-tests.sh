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
total=$(grep -oP 'Total: \K[0-9]+' /tmp/xunit-$$.log | tail -1)
failed=$(grep -oP 'Total: [0-9]+, Errors: [0-9]+, Failed: \K[0-9]+' /tmp/xunit-$$.log | tail -1)
errors=$(grep -oP 'Total: [0-9]+, Errors: \K[0-9]+' /tmp/xunit-$$.log | tail -1)
skipped=$(grep -oP 'Skipped: \K[0-9]+' /tmp/xunit-$$.log | tail -1)
rm -f /tmp/xunit-$$.log
total=${total:-0}; failed=$(( ${failed:-0} + ${errors:-0} )); skipped=${skipped:-0}
[ "$total" -gt 0 ] || failed=$(( failed + 1 ))
echo "$(( total - ${failed:-0} + ${errors:-0} - skipped )) passed, $failed failed"
[ $rc -eq 0 ] && [ "$failed" -eq 0 ]

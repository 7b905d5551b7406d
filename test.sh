#!/usr/bin/env bash
# Builds the driver, the stand-ins in stubs/, the example and the tests, then runs the tests
# under Mono with the xunit console runner. Exits non-zero when a build or a test fails.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build example/Example.vbproj -nologo -v q
dotnet build tests/PosTerminal.Tests.vbproj -nologo -v q
packages=$(dotnet nuget locals global-packages --list | sed 's/^global-packages: //')
log=$(mktemp)
status=0
mono "$packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" \
    tests/bin/Debug/net48/PosTerminal.Tests.dll -noshadow | tee "$log" || status=$?
# The runner's summary, as one plain closing line.
sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\), Skipped: \([0-9]*\).*/\1 \2 \3 \4/p' "$log" | tail -n 1 |
    while read -r total errors failed skipped; do
        echo "$((total - failed - skipped)) passed, $((failed + errors)) failed, $skipped skipped"
    done
rm -f "$log"
exit "$status"

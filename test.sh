#!/usr/bin/env bash
# Builds everything and runs all tests on a throwaway PostgreSQL; last line: "N passed, N failed".
set -uo pipefail
cd "$(dirname "$0")"
. scripts/env.sh
need_mono
dotnet build tests/ObrefenEBTHostService.Tests -c Release -nologo > /tmp/obrefen-build.log || { cat /tmp/obrefen-build.log; echo "0 passed, 1 failed"; exit 1; }
pg_up 55433 || { echo "0 passed, 1 failed"; exit 1; }
trap pg_down EXIT
# The runner runs in its own process with the tests' config as its own: once the ASMX client
# loads System.Web, Mono reads configuration from the process's exe config.
RUNNER=$(mktemp -d /tmp/obrefen-xunit.XXXXXX)
cp "$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')"xunit.runner.console/2.9.3/tools/net472/* "$RUNNER"
cp tests/ObrefenEBTHostService.Tests/bin/Release/net48/Tests.dll.config "$RUNNER/xunit.console.exe.config"
mono "$RUNNER/xunit.console.exe" tests/ObrefenEBTHostService.Tests/bin/Release/net48/Tests.dll -noappdomain 2>&1 | tee /tmp/obrefen-tests.log
rm -rf "$RUNNER"
summary=$(grep -oE 'Total: [0-9]+, Errors: [0-9]+, Failed: [0-9]+' /tmp/obrefen-tests.log | tail -n 1)
read -r total errors failed <<<"$(echo "$summary" | grep -oE '[0-9]+' | tr '\n' ' ')"
total=${total:-0}; errors=${errors:-1}; failed=${failed:-0}
echo "$((total - failed)) passed, $((failed + errors)) failed"
[ -n "$summary" ] && [ "$errors" = 0 ] && [ "$failed" = 0 ] && [ "$total" -gt 0 ]

#!/usr/bin/env bash
# The README's test command: builds OblaVel and its tests, starts the stand-ins and runs the
# tests under Mono on a virtual display.
OBLAVEL_PROJECT=tests/OblaVel.Tests/OblaVel.Tests.vbproj source "$(dirname "$0")/../stubs/standins.sh"
set +e
runner=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
xvfb-run -a $mono_paths "$runner" "$top/tests/OblaVel.Tests/bin/Debug/net48/OblaVel.Tests.dll" -parallel none -noshadow | tee "$work/tests.log"
status=${PIPESTATUS[0]}
sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\).*/\1 \2 \3/p' "$work/tests.log" | tail -1 |
    while read -r total errors failed; do echo "$((total - errors - failed)) passed, $((errors + failed)) failed"; done
exit $status

#!/usr/bin/env bash
# Builds everything and runs all tests under Mono in a virtual display (the README's test command).
set -euo pipefail
cd "$(dirname "$0")"
dotnet build PrinoRix.slnx -nologo -v quiet
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe"
cd DshEng4/bin
# One runner process per test assembly: a second assembly in the same Mono process crashes the runtime.
status=0
for tests in Eng4VbSmallDemo.Tests.dll PrinoRix.Tests.dll; do
    MONO_IOMAP=all xvfb-run -a -s "-screen 0 1600x1000x24" mono "$runner" "$tests" -noshadow -parallel none || status=1
done
exit $status

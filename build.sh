#!/bin/bash
# Builds NGTrace2, its tests and its stand-ins; "bash build.sh test" then runs the tests.
set -e
cd "$(dirname "$0")"
dotnet build tests/NGTrace2.Tests -nologo -v q -clp:ErrorsOnly
if [ "$1" = "test" ]; then
    packages=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')
    mono "$packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe" tests/NGTrace2.Tests/bin/Debug/net48/NGTrace2.Tests.dll -parallel none
fi

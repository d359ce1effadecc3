#!/bin/bash
# Builds NGTrace2, its tests and its stand-ins; "bash build.sh test" then runs the tests.
set -e
cd "$(dirname "$0")"
dotnet build tests/NGTrace2.Tests -nologo -v q -clp:ErrorsOnly
# The PG5 communication library stand-in, in the PG5 program folder that stubs/start.sh sets up.
apps="stubs/PG5/PG5 V2.1.100"
mkdir -p "$apps" stubs/PG5/Libs
gcc -shared -fPIC -O2 -o "$apps/ScommDll52.dll" stubs/pcd/pcd.c
# The PG5 program Spm52.exe stand-in, beside it: Edit Settings reads its file version.
dotnet build stubs/Spm52 -nologo -v q -clp:ErrorsOnly -o "$apps"
# The help file, beside NGTrace2.exe.
(cd src/Help && chmcmd NGTrace2.hhp > /dev/null 2>&1)
mv src/Help/NGTrace2.chm src/bin/Debug/net48/
if [ "$1" = "test" ]; then
    packages=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')
    # A new user profile (HOME), where the tests put the PG5Global.ini that Edit Settings finds.
    export LD_LIBRARY_PATH="$PWD/$apps" MONO_IOMAP=all HOME="$(mktemp -d)"
    mono "$packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe" tests/NGTrace2.Tests/bin/Debug/net48/NGTrace2.Tests.dll -parallel none -noshadow
fi

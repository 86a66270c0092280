#!/bin/bash
# Builds both programs with their stand-ins and tests, then runs every test under mono in Xvfb.
set -e
cd "$(dirname "$0")"
dotnet build -c Release 002_LTVStart/tests/LTVStart.Tests.vbproj
dotnet build -c Release 001_LTVUninst/tests/LTVUninst.Tests.csproj
export MONO_IOMAP=all
xvfb-run -a mono "${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe" \
    002_LTVStart/tests/bin/Release/net48/LTVStart.Tests.dll \
    001_LTVUninst/tests/bin/Release/net48/LTVUninst.Tests.dll -noshadow -parallel none

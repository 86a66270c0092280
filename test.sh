#!/bin/bash
# Builds both programs with their stand-ins and tests, then runs every test under mono in Xvfb.
set -e
cd "$(dirname "$0")"
dotnet build -c Release LTV_Start/tests/LTVStart.Tests.vbproj
dotnet build -c Release LTV_Uninst/tests/LTVUninst.Tests.csproj
export MONO_IOMAP=all
xvfb-run -a mono "${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe" \
    LTV_Start/tests/bin/Release/net48/LTVStart.Tests.dll \
    LTV_Uninst/tests/bin/Release/net48/LTVUninst.Tests.dll -noshadow -parallel none

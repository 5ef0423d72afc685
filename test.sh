#!/bin/bash
# Builds every part and runs every test under Mono (see README.md).
set -e
cd "$(dirname "$0")"
dotnet build Backend.slnx -c Release
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
xvfb-run -a mono "$runner" */tests/bin/Release/net48/*.Tests.dll -parallel none

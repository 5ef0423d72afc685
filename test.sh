#!/bin/bash
# Builds every part and runs every test under Mono, with the SQL Server stand-in on a free
# loopback port for the tests that need it (see README.md).
set -e
cd "$(dirname "$0")"
dotnet build Backend.slnx -c Release
port=$(python3 -c 'import socket; s = socket.socket(); s.bind(("127.0.0.1", 0)); print(s.getsockname()[1])')
data=$(mktemp -d)
dotnet stubs/SqlServer/bin/Release/net10.0/SqlServer.dll "$port" "$data" &
server=$!
trap 'kill $server; rm -rf "$data"' EXIT
until (echo > "/dev/tcp/127.0.0.1/$port") 2>/dev/null; do sleep 0.2; done
export BACKEND_SQL_SERVER="127.0.0.1,$port"
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
xvfb-run -a mono "$runner" */tests/bin/Release/net48/*.Tests.dll -parallel none

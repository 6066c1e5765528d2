#!/bin/bash
# Starts the site with run.sh (PORT, default 8090), runs the tests against it with xunit's console runner
# under Mono, and stops the servers that run.sh started.
set -e
cd "$(dirname "$0")"
export PORT=${PORT:-8090} RUN_DIR=/tmp/investigation-reports-test-$$
trap 'kill $(cat "$RUN_DIR"/*.pid) 2>/dev/null; rm -rf "$RUN_DIR"' EXIT
./run.sh
dotnet build tests/Tests.vbproj -nologo -v q
packages=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')
SITE_URL=http://127.0.0.1:$PORT mono "$packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" tests/bin/Debug/net48/Tests.dll

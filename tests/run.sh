#!/usr/bin/env bash
# Builds every project and runs the tests under Mono and Xvfb, after start/setup.sh.
set -eu
cd "$(dirname "$0")/.."
bash start/setup.sh
dotnet build BFPCDocumentation.slnx -nologo -v q
xvfb-run -a mono "${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" tests/bin/Debug/net48/BFPCTests.dll "$@"

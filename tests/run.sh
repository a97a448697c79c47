#!/usr/bin/env bash
# Builds every part and runs all the tests under Mono and Xvfb.
set -euo pipefail
cd "$(dirname "$0")/.."
export MONO_IOMAP=all
# In the runner's default domain, the one that the program and its COM-style clients run in.
xunit() { xvfb-run -a mono "$HOME/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" "$1" -appdomains denied; }

dotnet build tests/PartsTests/PartsTests.vbproj -nologo -v q
xunit tests/PartsTests/bin/Debug/PartsTests.dll

dotnet build tests/BettingAssistantTests/BettingAssistantTests.vbproj -nologo -v q
xunit tests/BettingAssistantTests/bin/Debug/BettingAssistantTests.dll

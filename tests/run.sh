#!/bin/bash
# The project's test command: installs and starts what the tests need, then builds and tests the whole solution.
set -euo pipefail
cd "$(dirname "$0")/.."
bash tests/servers.sh
export DISPLAY=${DISPLAY:-:99} MONO_IOMAP=all
dotnet build PribeNix.sln
dotnet test PribeNix.sln --no-build

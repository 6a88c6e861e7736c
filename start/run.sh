#!/usr/bin/env bash
# Starts the program after start/setup.sh: builds it and runs it under Mono (under Xvfb when there is
# no display) with the text placement fix of stubs/TextUnits. Arguments go to the program.
set -eu
cd "$(dirname "$0")/.."
bash start/setup.sh
dotnet build start/BFPCStart.vbproj -nologo -v q
source stubs/TextUnits/setup.sh
run=(mono start/bin/Debug/net48/BFPCStart.exe "$@")
if [ -z "${DISPLAY:-}" ]; then run=(xvfb-run -a "${run[@]}"); fi
MONO_IOMAP=all exec "${run[@]}"

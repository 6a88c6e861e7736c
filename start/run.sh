#!/usr/bin/env bash
# Starts the program: builds it, makes the CUPS PDF printer the default printer when CUPS is installed,
# and runs it under Mono (under Xvfb when there is no display) with the text placement fix of
# stubs/TextUnits. Arguments go to the program.
set -eu
cd "$(dirname "$0")/.."
dotnet build start/BFPCStart.vbproj -nologo -v q
if [ -e /usr/lib/cups/backend/cups-pdf ]; then
  pgrep -x cupsd >/dev/null || cupsd
  lpstat -p PDF >/dev/null 2>&1 || lpadmin -p PDF -v cups-pdf:/ -m lsb/usr/cups-pdf/CUPS-PDF_opt.ppd -E
  lpadmin -d PDF
fi
source stubs/TextUnits/setup.sh
run=(mono start/bin/Debug/net48/BFPCStart.exe "$@")
if [ -z "${DISPLAY:-}" ]; then run=(xvfb-run -a "${run[@]}"); fi
MONO_IOMAP=all exec "${run[@]}"

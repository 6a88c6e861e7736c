#!/usr/bin/env bash
# What the program and its tests need: Mono, Xvfb, gcc, and CUPS with the CUPS-PDF printer as the
# default printer (it writes each printout as a PDF under ~/PDF). Installs what is missing, starts cupsd.
set -eu
need=""
command -v mono >/dev/null || need="$need mono-complete"
command -v xvfb-run >/dev/null || need="$need xvfb xauth"
command -v gcc >/dev/null || need="$need gcc"
[ -e /usr/lib/cups/backend/cups-pdf ] || need="$need cups printer-driver-cups-pdf"
if [ -n "$need" ]; then
  apt-get update -qq && DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $need >/dev/null
fi
lpstat -r 2>/dev/null | grep -q "is running" || cupsd
for _ in $(seq 1 40); do lpstat -r 2>/dev/null | grep -q "is running" && break; sleep 0.5; done
lpstat -p PDF >/dev/null 2>&1 || lpadmin -p PDF -v cups-pdf:/ -m lsb/usr/cups-pdf/CUPS-PDF_opt.ppd -E
lpadmin -d PDF

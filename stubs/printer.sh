#!/usr/bin/env bash
# Stand-in for the shop's printer: CUPS with the cups-pdf queue "PDF" as the default printer.
# Printed pages land as PDF files in $HOME/PDF. Safe to run twice.
set -e
pgrep -x cupsd >/dev/null || cupsd
for i in $(seq 1 20); do lpstat -r 2>/dev/null | grep -q "is running" && break; sleep 0.5; done
lpstat -p PDF >/dev/null 2>&1 || lpadmin -p PDF -E -v cups-pdf:/ -m lsb/usr/cups-pdf/CUPS-PDF_opt.ppd -o PageSize=A4
lpadmin -d PDF

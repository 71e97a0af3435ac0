#!/bin/sh
# Stand-in for a printer: starts CUPS (Debian's cups) if it is not running and makes a PDF queue
# (Debian's printer-driver-cups-pdf) the default printer, so Mono's printing finds a printer.
# Pages printed to it land as PDF files under ~/PDF (the package's default).
pgrep -x cupsd >/dev/null || cupsd
for i in 1 2 3 4 5 6 7 8 9 10; do lpstat -r 2>/dev/null | grep -q "is running" && break; sleep 1; done
lpstat -p PDF >/dev/null 2>&1 || lpadmin -p PDF -E -v cups-pdf:/ -P /usr/share/ppd/cups-pdf/CUPS-PDF_opt.ppd
lpadmin -d PDF

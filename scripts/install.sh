#!/bin/sh
# Installs what SK5103 needs from Debian's packages (Mono, Xvfb, a Japanese font,
# CUPS with a PDF queue, pdftotext) and starts CUPS with the queue PDF.
set -e
export DEBIAN_FRONTEND=noninteractive
if ! command -v mono >/dev/null || ! command -v xvfb-run >/dev/null || ! command -v cupsd >/dev/null \
   || ! command -v pdftotext >/dev/null || [ ! -d /usr/lib/mono/gac/System.Data.OracleClient ]; then
  apt-get update -qq
  apt-get install -y -qq mono-complete libmono-oracle4.0-cil xvfb xauth fonts-ipafont-gothic \
    cups cups-bsd printer-driver-cups-pdf poppler-utils >/dev/null
fi
# CUPS and its PDF queue (the printer of the settings file is "PDF")
running() { lpstat -r 2>/dev/null | grep -q "is running"; }
if ! running; then
  mkdir -p /run/cups
  /usr/sbin/cupsd || true
  for i in 1 2 3 4 5 6 7 8 9 10; do running && break; sleep 1; done
fi
if ! lpstat -p PDF >/dev/null 2>&1; then
  lpadmin -p PDF -E -v cups-pdf:/ -m lsb/usr/cups-pdf/CUPS-PDF_opt.ppd 2>/dev/null \
    || lpadmin -p PDF -E -v cups-pdf:/ -P /usr/share/ppd/cups-pdf/CUPS-PDF_opt.ppd
fi
lpadmin -d PDF
cupsenable PDF; cupsaccept PDF

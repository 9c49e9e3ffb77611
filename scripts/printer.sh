#!/bin/bash
# The printer's stand-in: CUPS with its PDF printer "PDF" (printer-driver-cups-pdf).
pgrep -x cupsd >/dev/null || cupsd
lpstat -p PDF >/dev/null 2>&1 || lpadmin -p PDF -v cups-pdf:/ -E -m lsb/usr/cups-pdf/CUPS-PDF_opt.ppd

#!/usr/bin/env bash
# README step: sets up a printer for "Print Report" and "Print Screen". Mono prints through CUPS, so
# this installs CUPS with the PDF printer driver (cups-pdf), starts the CUPS scheduler if it is not
# running and adds the queue "PDF" as the default printer. Each printed job lands as a PDF file in
# the PDF folder of the printing user's home (~/PDF, cups-pdf's setting "Out" in
# /etc/cups/cups-pdf.conf). Needs root (through sudo otherwise).
set -euo pipefail
sudo=""
[ "$(id -u)" -eq 0 ] || sudo=sudo
if ! command -v cupsd >/dev/null || [ ! -x /usr/lib/cups/backend/cups-pdf ]; then
	$sudo apt-get update
	DEBIAN_FRONTEND=noninteractive $sudo apt-get install -y cups printer-driver-cups-pdf
fi
running() { lpstat -r 2>/dev/null | grep -q "is running"; }
running || $sudo cupsd
for _ in $(seq 50); do running && break; sleep 0.2; done
$sudo lpadmin -p PDF -E -v cups-pdf:/ -P /usr/share/ppd/cups-pdf/CUPS-PDF_opt.ppd
$sudo lpadmin -d PDF
lpstat -d -v

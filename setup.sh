#!/usr/bin/env bash
# Installs what the program and its tests need from Debian's packages, and makes the cups-pdf
# printer the default destination. Safe to run again.
set -euo pipefail
export DEBIAN_FRONTEND=noninteractive
SUDO=""
[ "$(id -u)" -eq 0 ] || SUDO="sudo"

$SUDO apt-get update
$SUDO apt-get install -y --no-install-recommends mono-complete libgdiplus xvfb xauth \
    cups cups-client printer-driver-cups-pdf fonts-ipafont-gothic

# cupsd is started by hand where no service manager runs it.
if ! lpstat -r 2>/dev/null | grep -q "is running"; then
    $SUDO /usr/sbin/cupsd
    for _ in $(seq 1 30); do
        lpstat -r 2>/dev/null | grep -q "is running" && break
        sleep 1
    done
fi

if ! lpstat -p PDF >/dev/null 2>&1; then
    $SUDO lpadmin -p PDF -v cups-pdf:/ -m lsb/usr/cups-pdf/CUPS-PDF_opt.ppd -E
fi
$SUDO lpadmin -d PDF
lpstat -d

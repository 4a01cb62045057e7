#!/usr/bin/env bash
# Stand-in for the meter (a device), written from the protocol the program's code speaks:
# starts it on a pseudo-terminal whose other end is linked to a port path, after building the
# LD_PRELOAD shim that Mono's SerialPort needs on a pty. The program (and any test process that
# opens the port) must run with LD_PRELOAD=<shim>; --shim builds it and prints its path.
#   start-device.sh [--link PATH] [--type 550|520] [--state FILE] [--verbose]
#   start-device.sh --shim
# Defaults: --link /dev/ttyUSB0 (found by SerialPort.GetPortNames and Auto Scan; needs root),
# --type 550, --state ~/.nbm-device/state-<type>.json (written with defaults when missing).
set -euo pipefail
here="$(cd "$(dirname "$0")" && pwd)"
shim="$here/build/ptyshim.so"
if [ ! -f "$shim" ] || [ "$here/ptyshim.c" -nt "$shim" ]; then
	mkdir -p "$here/build"
	gcc -shared -fPIC -O2 -o "$shim" "$here/ptyshim.c" -ldl
fi
if [ "${1:-}" = "--shim" ]; then
	echo "$shim"
	exit 0
fi
echo "start the program with LD_PRELOAD=$shim" >&2
exec python3 -B "$here/nbm_device.py" "$@"

#!/usr/bin/env bash
# Starts NBM-TS: builds it if needed, starts the meter stand-in (stubs/nbm-device) on /dev/ttyUSB0
# (needs root; through sudo otherwise), runs the program with Mono (under Xvfb when there is no
# display) and stops the stand-in when the program ends. Arguments go to the program.
set -euo pipefail
cd "$(dirname "$0")/.."
exe=projects/NBM-TS/bin/Debug/net48/NBM-TS.exe
if [ ! -f "$exe" ] || [ -n "$(find projects stubs -newer "$exe" \( -name '*.cs' -o -name '*.vb' -o -name '*.csproj' -o -name '*.vbproj' -o -name '*.resx' -o -name '*.ver' \) -print -quit)" ]; then
	dotnet build projects/NBM-TS/NBM-TS.csproj
fi
sudo=""
[ "$(id -u)" -eq 0 ] || sudo=sudo
$sudo bash stubs/nbm-device/start-device.sh --link /dev/ttyUSB0 &
device=$!
trap '$sudo kill $device 2>/dev/null || true' EXIT
for _ in $(seq 100); do [ -e /dev/ttyUSB0 ] && break; sleep 0.1; done
export MONO_IOMAP=all
export LD_PRELOAD="$(bash stubs/nbm-device/start-device.sh --shim)"
if [ -n "${DISPLAY:-}" ]; then
	mono "$exe" "$@"
else
	xvfb-run -a -s "-screen 0 1280x1024x24" mono "$exe" "$@"
fi

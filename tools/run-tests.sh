#!/usr/bin/env bash
# Builds the solution and runs every test project (net48 through Mono, WinForms under Xvfb).
set -euo pipefail
cd "$(dirname "$0")/.."
export MONO_IOMAP=all
# the meter stand-in's pty needs the shim that lets Mono's SerialPort open it
export LD_PRELOAD="$(bash stubs/nbm-device/start-device.sh --shim)"
# a test that hangs is reported by name and its run ended
xvfb-run -a dotnet test NBM-TS.sln --blame-hang-timeout 10m

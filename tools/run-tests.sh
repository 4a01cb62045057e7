#!/usr/bin/env bash
# Builds the solution and runs every test project (net48 through Mono, WinForms under Xvfb).
set -euo pipefail
cd "$(dirname "$0")/.."
export MONO_IOMAP=all
# the meter stand-in's pty needs the shim that lets Mono's SerialPort open it
export LD_PRELOAD="$(bash stubs/nbm-device/start-device.sh --shim)"
dotnet build NBM-TS.sln
# One project at a time. A test that hangs is reported by name and its run ended. Mono's runtime
# now and then crashes a test host (seen in its class loader): a run that ends so, with no test
# failed, runs once more.
log="$(mktemp)"
trap 'rm -f "$log"' EXIT
for project in tests/*/*.csproj tests/*/*.vbproj; do
	for try in 1 2; do
		rc=0
		xvfb-run -a dotnet test "$project" --no-build --blame-hang-timeout 5m 2>&1 | tee "$log" || rc=$?
		[ "$rc" -eq 0 ] && break
		if [ "$try" -eq 2 ] || ! grep -q "Test host process crashed" "$log" || grep -qE "^ +Failed [A-Za-z]" "$log"; then
			exit "$rc"
		fi
		echo "test host crashed: $project runs once more"
	done
done

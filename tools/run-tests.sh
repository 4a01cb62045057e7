#!/usr/bin/env bash
# Builds the solution and runs every test project (net48 through Mono, WinForms under Xvfb).
set -euo pipefail
cd "$(dirname "$0")/.."
export MONO_IOMAP=all
xvfb-run -a dotnet test NBM-TS.sln

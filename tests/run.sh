#!/usr/bin/env bash
# Builds the program and runs its tests on a virtual X display (Xvfb), with the user's settings
# folders pointed at a fresh temporary folder so no test touches the real ones.
set -euo pipefail
cd "$(dirname "$0")/.."
home=$(mktemp -d)
export XDG_CONFIG_HOME="$home/config" XDG_DATA_HOME="$home/data" MONO_IOMAP=all
mkdir -p "$XDG_CONFIG_HOME" "$XDG_DATA_HOME"
# Xvfb picks a free display and writes its number once it accepts connections.
Xvfb -displayfd 3 -screen 0 1400x900x24 -nolisten tcp 3>"$home/display" >/dev/null 2>&1 &
xpid=$!
trap 'kill $xpid 2>/dev/null || true' EXIT
for _ in $(seq 100); do [ -s "$home/display" ] && break; sleep 0.1; done
export DISPLAY=":$(tr -d '[:space:]' < "$home/display")"
dotnet test tests "$@"

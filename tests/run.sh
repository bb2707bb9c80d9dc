#!/usr/bin/env bash
# Builds the program and runs its tests under Xvfb, with the user's settings folders pointed at
# a fresh temporary folder so no test touches the real ones.
set -euo pipefail
cd "$(dirname "$0")/.."
home=$(mktemp -d)
export XDG_CONFIG_HOME="$home/config" XDG_DATA_HOME="$home/data" MONO_IOMAP=all
mkdir -p "$XDG_CONFIG_HOME" "$XDG_DATA_HOME"
xvfb-run -a dotnet test tests "$@"

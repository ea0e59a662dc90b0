#!/usr/bin/env bash
# Starts the program under Mono: builds it if needed, then runs bin/valsalio.exe with its arguments
# (none: the default camera; a .ooi settings file; a .oor raw video file).
# Needs a display: on a machine without one, run it as `xvfb-run -a ./run.sh`.
set -eu
D="$(cd "$(dirname "$0")" && pwd)"
[ -f "$D/bin/valsalio.exe" ] || dotnet build "$D/CALVATRA.sln"
# HKLM as a first run leaves it (stubs/registry/README.md); a copy, since the program may write to it.
mkdir -p "$D/bin/registry" && cp -rn "$D/stubs/registry/LocalMachine" "$D/bin/registry/"
export MONO_IOMAP=all MONO_REGISTRY_PATH="$D/bin/registry"
exec mono "$D/bin/valsalio.exe" "$@"

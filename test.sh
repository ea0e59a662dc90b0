#!/usr/bin/env bash
# Runs all the tests (build first: dotnet build CALVATRA.sln). Needs a display: run it under xvfb-run -a.
set -u
cd "$(dirname "$0")"
export MONO_IOMAP=all
log=$(mktemp)
dotnet test CALVATRA.sln --no-build 2>&1 | tee "$log"
status=${PIPESTATUS[0]}
passed=$(grep -oE 'Passed: +[0-9]+' "$log" | awk '{s+=$2} END {print s+0}')
failed=$(grep -oE 'Failed: +[0-9]+' "$log" | awk '{s+=$2} END {print s+0}')
echo "$passed passed, $failed failed"
exit "$status"

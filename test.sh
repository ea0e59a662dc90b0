#!/usr/bin/env bash
# Runs all the tests (build first: dotnet build CALVATRA.sln). Needs a display: run it under xvfb-run -a.
# Mono's Windows Forms over libgdiplus has been seen to crash the program now and then (a native fault
# while painting); when the program the tests drive died that way, the tests run once more.
set -u
cd "$(dirname "$0")"
export MONO_IOMAP=all
marker=bin/tests/VBTests/program-crashed.txt
for attempt in 1 2; do
  rm -f "$marker"
  dotnet test CALVATRA.sln --no-build 2>&1 | tee /tmp/calvatra-test.log
  status=${PIPESTATUS[0]}
  [ "$status" -ne 0 ] && [ -f "$marker" ] && [ "$attempt" -eq 1 ] || break
  echo "The program crashed under Mono during the tests ($(cat "$marker")): running them once more."
done
passed=$(grep -oE 'Passed: +[0-9]+' /tmp/calvatra-test.log | awk '{s+=$2} END {print s+0}')
failed=$(grep -oE 'Failed: +[0-9]+' /tmp/calvatra-test.log | awk '{s+=$2} END {print s+0}')
echo "$passed passed, $failed failed"
exit "$status"

#!/usr/bin/env bash
# Builds everything, then runs each test class in its own Mono process on one Xvfb display (the
# host stand-in holds one drawing and one command line per process); prints "N passed, N failed".
set -u
cd "$(dirname "$0")/.."
export MONO_IOMAP=all
if [ -z "${TORNETIX_TEST_DISPLAY:-}" ]; then
  dotnet build TorneTix.sln -nologo -v q || exit 1
  # The tests keep their settings (Mono's registry) in a home of their own, made fresh for this
  # run, so the user's settings stay as they were.
  home=$(mktemp -d)
  # Mono's serial port opens the GPS receiver stand-in's pseudo-terminal with this map (see README).
  mkdir -p "$home/.mono" && cp stubs/GpsDevice/mono.config "$home/.mono/config"
  TORNETIX_TEST_DISPLAY=1 HOME="$home" xvfb-run -a bash tests/run.sh
  rc=$?; rm -rf "$home"; exit $rc
fi
bin=tests/TorneTix.Tests/bin/Debug/net48
passed=0; failed=0
for class in $(grep -ho "^Public Class [A-Za-z]*" tests/TorneTix.Tests/*.vb | awk '{print $3}' | sort -u); do
  log=$(mktemp)
  timeout 180 mono $bin/xunit.console.exe $bin/TorneTix.Tests.dll -class TorneTix.Tests.$class -noappdomain > "$log" 2>&1
  rc=$?
  summary=$(grep -oE 'Total: [0-9]+, Errors: [0-9]+, Failed: [0-9]+' "$log" | tail -1)
  if [ -z "$summary" ]; then
    [ $rc -eq 0 ] && { rm -f "$log"; continue; }   # a class without tests
    cat "$log"; echo "$class: the run ended without a summary (exit $rc)"; failed=$((failed + 1)); rm -f "$log"; continue
  fi
  read -r total errors fails < <(sed -E 's/Total: ([0-9]+), Errors: ([0-9]+), Failed: ([0-9]+)/\1 \2 \3/' <<<"$summary")
  [ $((fails + errors)) -gt 0 ] && grep -vE '^\s+at ' "$log"
  echo "$class: $summary$([ $rc -ne 0 ] && echo " (the process ended with $rc after its summary)")"
  passed=$((passed + total - fails)); failed=$((failed + fails + errors))
  rm -f "$log"
done
echo "$passed passed, $failed failed"
[ $failed -eq 0 ] && [ $passed -gt 0 ]

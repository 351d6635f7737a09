#!/usr/bin/env bash
# Runs every test project of the solution (forms under Xvfb) and ends with a line "N passed, N failed".
# Exits non-zero on a failure or when no test ran.
set -uo pipefail
SLN=${1:-All.sln}
LOG=$(mktemp)
export MONO_ENV_OPTIONS=--debug
# Forms need a display: a private Xvfb on a free display number of its own.
for _ in $(seq 50); do d=$((1000 + RANDOM % 9000)); [ -e /tmp/.X$d-lock ] || [ -e /tmp/.X11-unix/X$d ] || break; done
Xvfb :$d -screen 0 1280x1024x24 -nolisten tcp 2>"${XVFB_LOG:-/dev/null}" &
XPID=$!
for _ in $(seq 100); do [ -S /tmp/.X11-unix/X$d ] && break; sleep 0.1; done
export DISPLAY=:$d
trap 'kill $XPID 2>/dev/null' EXIT
# One test assembly at a time: the form tests then never meet on the display at once.
dotnet test "$SLN" -c Release --no-build -m:1 2>&1 | tee "$LOG"
rc=${PIPESTATUS[0]}
read -r p f n < <(grep -E '^(Passed|Failed)! +- Failed:' "$LOG" |
  sed -E 's/.*Failed: *([0-9]+), Passed: *([0-9]+).*/\2 \1/' |
  awk '{p+=$1; f+=$2; n++} END {print p+0, f+0, n+0}')
rm -f "$LOG"
if [ "$n" -eq 0 ] || { [ "$p" -eq 0 ] && [ "$f" -eq 0 ]; }; then echo "no tests ran"; [ $rc -eq 0 ] && rc=1; fi
echo "$p passed, $f failed"
exit $rc

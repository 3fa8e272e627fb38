#!/usr/bin/env bash
# Starts the database, builds the program, the stand-ins and the tests, and runs the tests under
# mono. The tests open windows: without a display, run it as  xvfb-run -a bash tests/run.sh
set -eo pipefail
cd "$(dirname "$0")/.."
bash stubs/db.sh
dotnet build tests/LP2544.Tests.vbproj -nologo -v q
cd tests/bin/Debug/net48
out=$(mktemp)
status=0
LANG=ja_JP.UTF-8 MONO_IOMAP=all timeout 900 mono xunit.console.exe LP2544.Tests.dll -parallel none 2>&1 | tee "$out" || status=$?
sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\), Skipped: \([0-9]*\).*/\1 \2 \3 \4/p' "$out" |
    while read -r t e f s; do echo "$((t - e - f - s)) passed, $((e + f)) failed, $s skipped"; done
rm -f "$out"
exit $status

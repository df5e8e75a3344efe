#!/bin/bash
# Builds and runs every test: starts and loads the database, then the xunit project under Mono and Xvfb.
set -eo pipefail
ROOT=$(cd "$(dirname "$0")" && pwd)
"$ROOT/db.sh"
export MONO_IOMAP=all
xvfb-run -a dotnet test "$ROOT/tests/Tests.vbproj" "$@" 2>&1 | tee "$ROOT/.data/test.log"
# The plain closing line: N passed, N failed.
grep -E "^(Passed|Failed)!" "$ROOT/.data/test.log" | tail -1 | sed -E 's/.*Failed: *([0-9]+), Passed: *([0-9]+).*/\2 passed, \1 failed/' || true


#!/bin/bash
# Starts the program: the database, then the host stand-in with the entry class given, e.g.
#   ./run.sh PeldeLix.AppPlugin      ./run.sh PrileRia.Rpt28501 [--customer App_DORTATIX]
set -e
ROOT=$(cd "$(dirname "$0")" && pwd)
"$ROOT/db.sh"
[ -f "$ROOT/stubs/Host/bin/Debug/Host.exe" ] || dotnet build "$ROOT/stubs/Host/Host.vbproj" >/dev/null
export MONO_IOMAP=all
if [ -z "$DISPLAY" ]; then exec xvfb-run -a mono "$ROOT/stubs/Host/bin/Debug/Host.exe" "$@"; fi
exec mono "$ROOT/stubs/Host/bin/Debug/Host.exe" "$@"

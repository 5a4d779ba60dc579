#!/usr/bin/env bash
# Starts the program with the given arguments against the SQL Server stand-in, starting PostgreSQL
# and the stand-in first when they are not running, and building the program when it is not built.
# It uses $DISPLAY, or a virtual display (Xvfb) when there is none.
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
exe="$here/src/bin/Debug/net48/LanbeRex.exe"
bash "$here/stubs/start-sqlserver.sh"
[ -f "$exe" ] || dotnet build "$here/LanbeRex.slnx" -nologo -v q
export LANG=${LANG:-en_US.UTF-8}
if [ -n "${DISPLAY:-}" ]; then exec mono "$exe" "$@"; fi
exec xvfb-run -a -s "-screen 0 1024x768x24" mono "$exe" "$@"

#!/usr/bin/env bash
# The test command: installs what is missing (Mono, Xvfb), starts PostgreSQL and the SQL Server
# stand-in, builds everything, drops the catalogs of earlier runs and runs the tests under Xvfb.
# It ends with the line "N passed, N failed".
set -euo pipefail
cd "$(dirname "$0")/.."
if ! command -v mono >/dev/null || ! command -v xvfb-run >/dev/null; then
    sudo=""; [ "$(id -u)" = 0 ] || sudo="sudo"
    $sudo apt-get update -qq
    DEBIAN_FRONTEND=noninteractive $sudo apt-get install -y -qq mono-complete xvfb xauth >/dev/null
fi
bash stubs/start-sqlserver.sh
dotnet build LanbeRex.slnx -nologo -v q
psql -d postgres -tAc "SELECT datname FROM pg_database WHERE datname LIKE 't\_%'" | while read -r db; do
    psql -d postgres -qc "DROP DATABASE \"$db\" WITH (FORCE)"
done
export LANG=en_US.UTF-8
runner=$(find "${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net452" -name xunit.console.exe)
results=$(mktemp)
status=0
xvfb-run -a mono "$runner" tests/bin/Debug/net48/LanbeRex.Tests.dll -parallel none -xml "$results" || status=$?
passed=$(grep -o '<assembly [^>]*' "$results" | grep -o ' passed="[0-9]*"' | grep -o '[0-9]*' || echo 0)
failed=$(grep -o '<assembly [^>]*' "$results" | grep -o ' failed="[0-9]*"' | grep -o '[0-9]*' || echo 0)
echo "$passed passed, $failed failed"
exit $status

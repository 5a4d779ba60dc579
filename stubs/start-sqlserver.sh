#!/usr/bin/env bash
# Starts the stand-in for Microsoft SQL Server (a TDS front end over PostgreSQL, stubs/SqlServer):
# the PostgreSQL 15 cluster, a superuser role for the current user, then the stand-in itself on
# port 1433 when nothing listens there yet. Safe to run again. Settings passed through:
# SQLSTANDIN_PG (Npgsql connection string without Database), SQLSTANDIN_SCHEMA (T-SQL script),
# SQLSTANDIN_PORT (1433), SQLSTANDIN_TRACE=1 (log every statement).
# Its log: $SQLSTANDIN_LOG, by default /tmp/sqlserver-standin.log.
set -euo pipefail
here=$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)
log=${SQLSTANDIN_LOG:-/tmp/sqlserver-standin.log}
user=$(id -un)

as_postgres() {
    if [ "$user" = postgres ]; then "$@"; elif [ "$(id -u)" = 0 ]; then runuser -u postgres -- "$@"; else sudo -n -u postgres "$@"; fi
}
port=${SQLSTANDIN_PORT:-1433}
listening() { (exec 3<>/dev/tcp/127.0.0.1/"$port") 2>/dev/null; }

pg_lsclusters -h | grep -q '^15 \+main ' || pg_createcluster 15 main >/dev/null
pg_lsclusters -h | grep '^15 \+main ' | grep -q online || pg_ctlcluster 15 main start
for _ in $(seq 1 30); do pg_isready -q && break; sleep 1; done
pg_isready -q || { echo "PostgreSQL 15 did not start" >&2; exit 1; }
if [ "$(as_postgres psql -tAc "SELECT 1 FROM pg_roles WHERE rolname = '$user'")" != 1 ]; then
    as_postgres createuser --superuser "$user"
fi

if listening; then exit 0; fi
dotnet build "$here/SqlServer/SqlServer.vbproj" -c Release -nologo -v q >"$log.build" 2>&1 || { cat "$log.build" >&2; exit 1; }
nohup dotnet "$here/SqlServer/bin/Release/net10.0/SqlServer.dll" >"$log" 2>&1 </dev/null &
for _ in $(seq 1 60); do listening && exit 0; sleep 0.5; done
echo "The SQL Server stand-in did not start listening on port $port; its log ($log):" >&2
cat "$log" >&2
exit 1

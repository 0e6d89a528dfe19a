#!/usr/bin/env bash
# Starts what stands in for SQL Server: PostgreSQL (Debian; not as root, data in a folder of its
# own), loaded with db/edoka.sql and db/beispiel.sql on first start, and the TDS stand-in on
# 127.0.0.1:$EDKB14_SQLPORT. "start.sh stop" stops both; "start.sh neu" loads the database afresh.
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
root=$(cd "$here/../.." && pwd)
data=${EDKB14_DATA:-/tmp/edkb14-db}
port=${EDKB14_SQLPORT:-14330}
pgbin=$(ls -d /usr/lib/postgresql/*/bin | sort -V | tail -1)
als_pg() { if [ "$(id -u)" = 0 ]; then runuser -u postgres -- "$@"; else "$@"; fi; }

if [ "${1:-}" = stop ]; then
  [ -f "$data/sqlserver.pid" ] && kill "$(cat "$data/sqlserver.pid")" 2>/dev/null || true
  als_pg "$pgbin/pg_ctl" -D "$data/pg" -m fast stop >/dev/null 2>&1 || true
  exit 0
fi

mkdir -p "$data/pg"
[ "$(id -u)" = 0 ] && chown postgres "$data" "$data/pg"
if [ ! -f "$data/pg/PG_VERSION" ]; then
  als_pg "$pgbin/initdb" -D "$data/pg" -U edoka -A trust >/dev/null
fi
if ! als_pg "$pgbin/pg_ctl" -D "$data/pg" status >/dev/null 2>&1; then
  als_pg "$pgbin/pg_ctl" -D "$data/pg" -o "-k $data/pg -c listen_addresses=''" -l "$data/pg/server.log" -w start >/dev/null
fi
if [ "${1:-}" = neu ]; then
  psql -h "$data/pg" -U edoka -d postgres -qc "drop database if exists edoka" 2>/dev/null
fi
if ! psql -h "$data/pg" -U edoka -d postgres -tAc "select 1 from pg_database where datname='edoka'" | grep -q 1; then
  psql -h "$data/pg" -U edoka -d postgres -qc "create database edoka"
  psql -h "$data/pg" -U edoka -d edoka -q -v ON_ERROR_STOP=1 -f "$root/db/edoka.sql" -f "$root/db/beispiel.sql" >/dev/null
fi

if ! (exec 3<>/dev/tcp/127.0.0.1/$port) 2>/dev/null; then
  dotnet build "$here/SqlServer.vbproj" -c Release -o "$data/sqlserver" -v q -nologo >/dev/null
  nohup dotnet "$data/sqlserver/SqlServer.dll" "$port" "Host=$data/pg;Username=edoka;Pooling=true" >"$data/sqlserver.log" 2>&1 &
  echo $! >"$data/sqlserver.pid"
  for _ in $(seq 50); do (exec 3<>/dev/tcp/127.0.0.1/$port) 2>/dev/null && break; sleep 0.2; done
fi
echo "SQL Server stand-in on 127.0.0.1,$port (PostgreSQL data in $data)"

#!/usr/bin/env bash
# Stand-in for the suite's Oracle server: starts a PostgreSQL cluster on loopback (localhost:55432, user sk5018,
# trust) and loads SK5018's schema (src/db) and this folder's sample data into database sk5018, afresh each time.
set -e
here=$(cd "$(dirname "$0")" && pwd)
data=${SK5018_PGDATA:-/tmp/sk5018-pg}
bin=$(ls -d /usr/lib/postgresql/*/bin | sort -V | tail -n 1)
as_pg() { if [ "$(id -u)" = 0 ]; then runuser -u postgres -- "$@"; else "$@"; fi; }
if [ ! -f "$data/PG_VERSION" ]; then
  mkdir -p "$data"; [ "$(id -u)" = 0 ] && chown postgres "$data"
  as_pg "$bin/initdb" -D "$data" -U sk5018 --auth=trust -E UTF8 --no-locale >/dev/null
fi
as_pg "$bin/pg_ctl" -D "$data" status >/dev/null 2>&1 ||
  as_pg "$bin/pg_ctl" -D "$data" -w -l "$data/server.log" -o "-p 55432 -k /tmp -c listen_addresses=localhost" start >/dev/null
sql() { psql -q -h localhost -p 55432 -U sk5018 -v ON_ERROR_STOP=1 "$@"; }
sql -d postgres -c "DROP DATABASE IF EXISTS sk5018" -c "CREATE DATABASE sk5018"
sql -d sk5018 -f "$here/../../src/db/SK5018.sql" -f "$here/sample.sql"
echo "PostgreSQL stand-in ready on localhost:55432 (database sk5018)"

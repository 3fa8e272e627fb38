#!/usr/bin/env bash
# Stand-in for the Oracle server: starts PostgreSQL on 127.0.0.1 at the port of the initial
# settings (src/INI/MateConst.xml), with its data in /tmp/lp2544-pgdata-* (one for each
# checkout), and loads src/DB/schema.sql and the Oracle functions of stubs/oracle.sql. Run as
# root, the server runs as the postgres user.
set -e
cd "$(dirname "$0")/.."
setting() { sed -n "s:.*<$1>\(.*\)</$1>.*:\1:p" src/INI/MateConst.xml; }
port=$(setting XmlDB_PORT) user=$(setting XmlDB_USER) name=$(setting XmlDB_NAME)
bin=$(ls -d /usr/lib/postgresql/*/bin | sort -V | tail -n 1)
data=/tmp/lp2544-pgdata-$(echo "$PWD" | md5sum | cut -c1-8)
as_pg() { if [ "$(id -u)" = 0 ]; then runuser -u postgres -- "$@"; else "$@"; fi; }
if [ ! -f "$data/PG_VERSION" ]; then
    mkdir -p "$data"
    if [ "$(id -u)" = 0 ]; then chown postgres "$data"; fi
    as_pg "$bin/initdb" -D "$data" -U "$user" --auth=trust -E UTF8 --locale=C >/dev/null
fi
as_pg "$bin/pg_ctl" -D "$data" status >/dev/null 2>&1 ||
    as_pg "$bin/pg_ctl" -D "$data" -l "$data/server.log" -w \
        -o "-p $port -k /tmp -c listen_addresses=127.0.0.1" start >/dev/null
psql="env PGOPTIONS=-cclient_min_messages=warning psql -h 127.0.0.1 -p $port -U $user -v ON_ERROR_STOP=1 -q"
$psql -d postgres -tAc "SELECT 1 FROM pg_database WHERE datname = '$name'" | grep -q 1 ||
    $psql -d postgres -c "CREATE DATABASE $name"
$psql -d "$name" -f src/DB/schema.sql -f stubs/oracle.sql

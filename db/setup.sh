#!/usr/bin/env bash
# Starts Debian's PostgreSQL cluster, lets role IDSA in from this machine without a password
# (the code keeps its own hidden one), and makes the empty databases BHQ and S01 from the schema
# files. Run as root; safe to run again. Usage: db/setup.sh [store database ...]
set -e
here=$(cd "$(dirname "$0")" && pwd)
ver=$(ls /etc/postgresql | sort -n | tail -1)
hba=/etc/postgresql/$ver/main/pg_hba.conf
grep -q '^host all "IDSA" 127.0.0.1/32 trust' "$hba" || sed -i '1i host all "IDSA" 127.0.0.1/32 trust' "$hba"
pg_ctlcluster "$ver" main status >/dev/null 2>&1 || pg_ctlcluster "$ver" main start
pg_ctlcluster "$ver" main reload
psql_() { su postgres -c "psql -q -v ON_ERROR_STOP=1 $*"; }
psql_ "-tAc \"select 1 from pg_roles where rolname='IDSA'\"" | grep -q 1 || psql_ "-c 'create role \"IDSA\" login'"
make_db() {
  psql_ "-tAc \"select 1 from pg_database where datname='$1'\"" | grep -q 1 && return
  psql_ "-c 'create database \"$1\" owner \"IDSA\" encoding 'UTF8' template template0'"
  psql -q -v ON_ERROR_STOP=1 -h 127.0.0.1 -U IDSA -d "$1" -f "$2"
}
make_db BHQ "$here/bhq.sql"
for db in ${@:-S01}; do make_db "$db" "$here/store.sql"; done

#!/bin/bash
# Starts PostgreSQL on loopback and loads the schemas: the store and menu databases on port 5432
# (role bk35), the head-office database on port 3504 (role idsa, as the program names it).
set -e
DB=$(cd "$(dirname "$0")/../db" && pwd)
PGBIN=/usr/lib/postgresql/15/bin
service postgresql start >/dev/null
sql() { su postgres -c "psql -p $1 -h $([ $1 = 5432 ] && echo /var/run/postgresql || echo /tmp) -qtAc \"$2\""; }
[ "$(sql 5432 "select 1 from pg_roles where rolname='bk35'")" = 1 ] || sql 5432 "create role bk35 login createdb password 'bk35'"
for d in bk35 bk35menu; do
  [ "$(sql 5432 "select 1 from pg_database where datname='$d'")" = 1 ] || sql 5432 "create database $d owner bk35"
done
export PGPASSWORD=bk35 PGOPTIONS="-c client_min_messages=warning"
psql -h 127.0.0.1 -U bk35 -d bk35 -q -v ON_ERROR_STOP=1 -f "$DB/store.sql" >/dev/null
psql -h 127.0.0.1 -U bk35 -d bk35menu -q -v ON_ERROR_STOP=1 -f "$DB/menu.sql" >/dev/null
HQ=/var/lib/postgresql/apsendhq-hq
[ -d $HQ ] || su postgres -c "$PGBIN/initdb -D $HQ -A trust >/dev/null"
su postgres -c "$PGBIN/pg_ctl -D $HQ status >/dev/null" || su postgres -c "$PGBIN/pg_ctl -D $HQ -o '-p 3504 -k /tmp' -l $HQ.log -w start >/dev/null"
[ "$(sql 3504 "select 1 from pg_roles where rolname='idsa'")" = 1 ] || sql 3504 "create role idsa login createdb password 'YOUR_PASSWORD'"
[ "$(sql 3504 "select 1 from pg_database where datname='idsa'")" = 1 ] || sql 3504 "create database idsa owner idsa"
psql -h 127.0.0.1 -p 3504 -U idsa -d idsa -q -v ON_ERROR_STOP=1 -f "$DB/hq.sql" >/dev/null

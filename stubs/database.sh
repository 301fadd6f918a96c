#!/bin/bash
# Stand-in for SQL Server: a PostgreSQL 15 cluster in .run/pgdata on 127.0.0.1:$DB_PORT with stubs/compat.sql,
# db/schema.sql and db/firstrun.sql loaded when the database is first made. Usage: stubs/database.sh start|stop|fresh (fresh: stop and drop the data)
cd "$(dirname "$0")/.."
. "${SETTINGS:-./settings.env}"
BIN=/usr/lib/postgresql/15/bin; RUN=$(realpath -m "${RUN_DIR:-.run}"); PGDATA=$RUN/pgdata
as_pg() { runuser -u postgres -- "$@"; }
# The data folder must be reachable by the postgres user; where the repository is not, it goes to /var/tmp.
mkdir -p "$RUN"; as_pg test -x "$RUN" || PGDATA=/var/tmp/pgdata-$DB_PORT
sql() { PGOPTIONS="-c client_min_messages=warning" "$BIN/psql" -U postgres -h "$PGDATA" -p "$DB_PORT" -X -q -v ON_ERROR_STOP=1 "$@"; }
case "$1" in
stop|fresh) [ -f "$PGDATA/postmaster.pid" ] && as_pg "$BIN/pg_ctl" -D "$PGDATA" -m fast -w stop >/dev/null
  [ "$1" = fresh ] && rm -rf "$PGDATA"; exit 0 ;;
start) ;;
*) echo "usage: $0 start|stop|fresh" >&2; exit 2 ;;
esac
LOG=$PGDATA.log; touch "$LOG" && chown postgres: "$LOG"
if [ ! -f "$PGDATA/PG_VERSION" ]; then
  mkdir -p "$PGDATA" && chown postgres: "$PGDATA" && chmod 700 "$PGDATA"
  as_pg "$BIN/initdb" -D "$PGDATA" -U postgres -E UTF8 --locale=C.UTF-8 --locale-provider=icu --icu-locale=pt-PT \
    --auth-local=trust --auth-host=scram-sha-256 >/dev/null || exit 1
fi
if ! as_pg "$BIN/pg_ctl" -D "$PGDATA" status >/dev/null; then
  as_pg "$BIN/pg_ctl" -D "$PGDATA" -w -l "$LOG" \
    -o "-c listen_addresses=127.0.0.1 -p $DB_PORT -k $PGDATA" start >/dev/null || exit 1
fi
[ "$(sql -tAc "SELECT 1 FROM pg_database WHERE datname = '$DB_NAME'")" = 1 ] && exit 0
sql -c "DO \$\$BEGIN IF NOT EXISTS (SELECT 1 FROM pg_roles WHERE rolname = '$DB_USER') THEN
  CREATE ROLE \"$DB_USER\" LOGIN; END IF; END\$\$; ALTER ROLE \"$DB_USER\" PASSWORD '$DB_PASSWORD';" \
  -c "CREATE DATABASE \"$DB_NAME\" OWNER \"$DB_USER\"" || exit 1
# tsql (compat.sql) comes before pg_catalog so that its sum and text operators take the place of the built-in ones.
sql -d "$DB_NAME" -c "ALTER DATABASE \"$DB_NAME\" SET search_path = public, dbo, tsql, pg_catalog;
  ALTER DATABASE \"$DB_NAME\" SET DateStyle = 'ISO, MDY'" || exit 1
files=(-f "$PWD/stubs/compat.sql"); for f in db/schema.sql db/firstrun.sql; do [ -f "$f" ] && files+=(-f "$PWD/$f"); done
if ! sql -U "$DB_USER" -d "$DB_NAME" -1 "${files[@]}" >/dev/null; then
  echo "database: loading ${files[*]} failed" >&2; sql -c "DROP DATABASE \"$DB_NAME\""; exit 1
fi

#!/bin/bash
# Starts the project's own MariaDB (data in .data/, 127.0.0.1 port ERP_DB_PORT, default 3307) if it
# is not running, and (re)creates and loads the databases from the schema files when they are
# missing or the schema files changed.
set -e
ROOT=$(cd "$(dirname "$0")" && pwd)
DATA=$ROOT/.data
SOCK=$DATA/mysqld.sock
PORT=${ERP_DB_PORT:-3307}
SQL="mariadb --no-defaults --socket=$SOCK -uroot --default-character-set=utf8mb4"
if ! $SQL -e 'select 1' >/dev/null 2>&1; then
  if [ ! -d "$DATA/db/mysql" ]; then
    mkdir -p "$DATA/db"
    mariadb-install-db --no-defaults --datadir="$DATA/db" --user=root --auth-root-authentication-method=normal >"$DATA/install.log" 2>&1
  fi
  mariadbd --no-defaults --datadir="$DATA/db" --socket="$SOCK" --port="$PORT" --bind-address=127.0.0.1 \
    --user=root --max-connections=2000 --lower-case-table-names=1 --sql-mode=NO_ENGINE_SUBSTITUTION \
    --character-set-server=utf8mb4 --collation-server=utf8mb4_general_ci \
    --pid-file="$DATA/mysqld.pid" >"$DATA/mysqld.log" 2>&1 &
  for i in $(seq 60); do $SQL -e 'select 1' >/dev/null 2>&1 && break; sleep 1; done
  $SQL -e 'select 1' >/dev/null
fi
cd "$ROOT"
# Stand-ins' tables first, then each part's, alphabetical within each folder.
MAIN="$( (ls stubs/sql/main*.sql; ls PeldeLix/sql/*.sql; ls PrileRia/sql/main*.sql) 2>/dev/null || true)"
LOCAL="$( (ls stubs/sql/local*.sql; ls PrileRia/sql/local*.sql) 2>/dev/null || true)"
SUM=$(cat $MAIN $LOCAL | md5sum | cut -d' ' -f1)
if [ "$(cat "$DATA/schema.md5" 2>/dev/null)" != "$SUM" ]; then
  $SQL -e "drop database if exists erp; drop database if exists prileria_db; create database erp; create database prileria_db;
           create user if not exists erp@'127.0.0.1' identified by 'erp'; grant all on *.* to erp@'127.0.0.1';"
  for f in $MAIN; do $SQL erp <"$f"; done
  for f in $LOCAL; do $SQL prileria_db <"$f"; done
  echo "$SUM" >"$DATA/schema.md5"
fi

#!/usr/bin/env bash
# Runs a command with the services the library needs: MariaDB (database POS_DB_NAME, schema loaded from
# src/Database/schema.sql) and an Xvfb display for the WinForms dialogs. Starts only what is not running
# and stops what it started.
set -euo pipefail
top=$(cd "$(dirname "$0")/.." && pwd)
data=${POS_DB_DATADIR:-/tmp/pos-mariadb}
port=${POS_DB_PORT:-3307}
db=${POS_DB_NAME:-posfront}
started_db=0; started_x=0

cleanup() {
  if [ "$started_db" = 1 ]; then mysqladmin --socket="$data/sock" -uroot shutdown 2>/dev/null || true; fi
  if [ "$started_x" = 1 ]; then kill "$xpid" 2>/dev/null || true; fi
}
trap cleanup EXIT

if ! mysqladmin --socket="$data/sock" -uroot ping >/dev/null 2>&1; then
  if [ ! -d "$data/mysql" ]; then
    mkdir -p "$data"
    mysql_install_db --user=root --datadir="$data" --auth-root-authentication-method=normal >/dev/null
  fi
  mysqld --user=root --datadir="$data" --socket="$data/sock" --port="$port" --bind-address=127.0.0.1 >"$data/mysqld.log" 2>&1 &
  started_db=1
  for _ in $(seq 60); do mysqladmin --socket="$data/sock" -uroot ping >/dev/null 2>&1 && break; sleep 1; done
fi
mysql --socket="$data/sock" -uroot -e "DROP DATABASE IF EXISTS \`$db\`; CREATE DATABASE \`$db\` CHARACTER SET utf8mb4;"
mysql --socket="$data/sock" -uroot "$db" < "$top/src/Database/schema.sql"

if [ -z "${DISPLAY:-}" ]; then
  Xvfb :99 -screen 0 1280x1024x24 >/dev/null 2>&1 &
  xpid=$!; started_x=1; export DISPLAY=:99; sleep 1
fi

export POS_CONNECTION_STRING=${POS_CONNECTION_STRING:-"Server=127.0.0.1;Port=$port;Database=$db;Uid=root;Pwd=;SslMode=None;AllowUserVariables=True;CharSet=utf8mb4"}
export MONO_IOMAP=all POS_DB_SOCKET="$data/sock" POS_DB_NAME="$db"
"$@"

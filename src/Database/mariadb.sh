#!/usr/bin/env bash
# Runs MariaDB (Debian's package) for RENROZA on 127.0.0.1:3306 with a data folder of its own,
# and loads Database/linkage_log.sql. "start" installs the package when missing, initialises the
# folder and starts the server in the background; "stop" stops only a server that "start" started;
# "running" tells whether that server runs; "sql" runs the mariadb client on torroro_db.
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
data=${RENROZA_DB_DIR:-$here/../../.mariadb}
mkdir -p "$data"
data=$(cd "$data" && pwd)
pidfile=$data/mariadbd.pid
sock=$data/mariadbd.sock

case "${1:-start}" in
start)
  if ! command -v mariadbd >/dev/null; then
    apt-get update
    DEBIAN_FRONTEND=noninteractive apt-get install -y mariadb-server
  fi
  if [ -f "$pidfile" ] && kill -0 "$(cat "$pidfile")" 2>/dev/null; then
    echo "MariaDB already started here (pid $(cat "$pidfile"))"
  else
    if [ ! -d "$data/db/mysql" ]; then
      mariadb-install-db --no-defaults --user="$(id -un)" --datadir="$data/db" >"$data/install.log" 2>&1
    fi
    setsid mariadbd --no-defaults --user="$(id -un)" --datadir="$data/db" --bind-address=127.0.0.1 \
      --port=3306 --socket="$sock" --pid-file="$pidfile" --log-error="$data/error.log" \
      </dev/null >/dev/null 2>&1 &
    for _ in $(seq 60); do
      mariadb-admin --no-defaults --socket="$sock" -uroot ping >/dev/null 2>&1 && break
      sleep 1
    done
  fi
  mariadb --no-defaults --socket="$sock" -uroot < "$here/linkage_log.sql"
  ;;
running)
  [ -f "$pidfile" ] && kill -0 "$(cat "$pidfile")" 2>/dev/null
  ;;
stop)
  if [ -f "$pidfile" ] && kill -0 "$(cat "$pidfile")" 2>/dev/null; then
    mariadb-admin --no-defaults --socket="$sock" -uroot shutdown
  fi
  ;;
sql)
  shift
  mariadb --no-defaults --socket="$sock" -uroot torroro_db "$@"
  ;;
esac

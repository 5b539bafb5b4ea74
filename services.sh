#!/usr/bin/env bash
# Starts or stops the servers that RENROZA's tests and start use here: MariaDB
# (src/Database/mariadb.sh) and the server-script stand-in (stubs/serverscript). "stop" stops only
# what "start" started.
set -euo pipefail
cd "$(dirname "$0")"
state=.services
mkdir -p "$state"
pidfile=$state/serverscript.pid

case "${1:-start}" in
start)
  if ! src/Database/mariadb.sh running; then touch "$state/mariadb"; fi
  src/Database/mariadb.sh start
  if ! { [ -f "$pidfile" ] && kill -0 "$(cat "$pidfile")" 2>/dev/null; }; then
    setsid python3 stubs/serverscript/serverscript.py </dev/null >"$state/serverscript.log" 2>&1 &
    echo $! >"$pidfile"
    for _ in $(seq 50); do
      (exec 3<>/dev/tcp/127.0.0.1/"${SERVERSCRIPT_PORT:-8765}") 2>/dev/null && break
      sleep 0.1
    done
  fi
  ;;
stop)
  if [ -f "$pidfile" ]; then kill "$(cat "$pidfile")" 2>/dev/null || true; rm -f "$pidfile"; fi
  if [ -f "$state/mariadb" ]; then src/Database/mariadb.sh stop; rm -f "$state/mariadb"; fi
  ;;
esac

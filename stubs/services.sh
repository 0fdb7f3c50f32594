#!/usr/bin/env bash
# Starts or stops, on 127.0.0.1, the stand-in servers in stubs/ and the MariaDB that the program
# uses here: `stubs/services.sh start` / `stubs/services.sh stop`. Their data lives in run/.
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
run="$(dirname "$here")/run"
mkdir -p "$run"

start() {
  # SQL Server stand-in (TDS on 127.0.0.1:14330, data in run/practice.sqlite)
  python3 "$here/sqlserver.py" 14330 "$run/practice.sqlite" "$(dirname "$here")/001_GarnoTor/src/Database/practice.sql" \
    >"$run/sqlserver.log" 2>&1 &
  echo $! >"$run/sqlserver.pid"
  for _ in $(seq 50); do (exec 3<>/dev/tcp/127.0.0.1/14330) 2>/dev/null && break; sleep 0.1; done
  # SMS HTTP gateway (127.0.0.1:18080, used as http_proxy)
  # SMTP sink (127.0.0.1:2525)
  # MariaDB (127.0.0.1:3306, data in run/mariadb)
  :
}

stop() {
  for f in "$run"/*.pid; do
    [ -e "$f" ] || continue
    kill "$(cat "$f")" 2>/dev/null || true
    rm -f "$f"
  done
}

"$@"

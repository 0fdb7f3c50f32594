#!/usr/bin/env bash
# Starts or stops, on 127.0.0.1, the stand-in servers in stubs/ and the MariaDB that the program
# uses here: `stubs/services.sh start` / `stubs/services.sh stop`. Their data lives in run/.
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
run="$(dirname "$here")/run"
mkdir -p "$run"

up() { (exec 3<>/dev/tcp/127.0.0.1/"$1") 2>/dev/null; }
wait_up() { for _ in $(seq 100); do up "$1" && return; sleep 0.1; done; }

# A service whose port already answers is left as it is.
start() {
  # SQL Server stand-in (TDS on 127.0.0.1:14330, data in run/practice.sqlite)
  up 14330 || { python3 "$here/sqlserver.py" 14330 "$run/practice.sqlite" \
    "$(dirname "$here")/001_GarnoTor/src/Database/practice.sql" >"$run/sqlserver.log" 2>&1 </dev/null &
    echo $! >"$run/sqlserver.pid"; wait_up 14330; }
  # SMS HTTP gateway (127.0.0.1:18080, used as http_proxy; data in run/sms)
  up 18080 || { python3 "$here/gateway.py" 18080 "$run/sms" >"$run/gateway.log" 2>&1 </dev/null &
    echo $! >"$run/gateway.pid"; wait_up 18080; }
  # SMTP sink (127.0.0.1:2525; messages in run/mail)
  up 2525 || { python3 "$here/smtpsink.py" 2525 "$run/mail" >"$run/smtpsink.log" 2>&1 </dev/null &
    echo $! >"$run/smtpsink.pid"; wait_up 2525; }
  # MariaDB (127.0.0.1:3306, data in run/mariadb), with the online-booking database and user that
  # My.Settings names by default (OnlineBookingDatabase, OnlineBookingUsername, OnlineBookingPassword)
  up 3306 && return
  [ -d "$run/mariadb/mysql" ] || mariadb-install-db --no-defaults --user=root --datadir="$run/mariadb" \
    --skip-test-db >"$run/mariadb.log" 2>&1
  mariadbd --no-defaults --user=root --datadir="$run/mariadb" --bind-address=127.0.0.1 --port=3306 \
    --skip-name-resolve --socket="$run/mariadb.sock" --pid-file="$run/mariadb.pid" >>"$run/mariadb.log" 2>&1 &
  echo $! >"$run/mariadb.pid"
  local sql=(mariadb --no-defaults -S "$run/mariadb.sock" -u root)
  for _ in $(seq 100); do "${sql[@]}" -e '' 2>/dev/null && break; sleep 0.2; done
  if ! "${sql[@]}" -e 'use onlinebooking' 2>/dev/null; then
    "${sql[@]}" -e "create database onlinebooking; create user if not exists onlinebooking@'%' identified by 'onlinebooking';
      grant all on onlinebooking.* to onlinebooking@'%'"
    "${sql[@]}" onlinebooking <"$(dirname "$here")/001_GarnoTor/src/Database/onlinebooking.sql"
  fi
}

stop() {
  for f in "$run"/*.pid; do
    [ -e "$f" ] || continue
    p=$(cat "$f" 2>/dev/null) || continue
    kill "$p" 2>/dev/null || true
    for _ in $(seq 300); do s=$(ps -o stat= -p "$p") && [ "${s#Z}" = "$s" ] || break; sleep 0.1; done
    rm -f "$f"
  done
}

"$@"

#!/bin/bash
# Starts the SQL Server stand-in for a run: MariaDB (own data dir, loopback only, lower_case_table_names=1)
# and the TDS server (SqlServer.exe under mono) in front of it, creates the login and loads the schema
# scripts (*.sql) of the external databases. `start.sh stop` stops both.
# Settings (environment, defaults): SQLSERVER_PORT=1433 (TDS), MARIADB_PORT=3306, SQLSERVER_USER=sa,
# SQLSERVER_PASSWORD=sepa2026, SQLSERVER_DATA=/tmp/brivirio-sqlserver (data dir, socket, logs, pids).
set -e
here=$(cd "$(dirname "$0")" && pwd)
export SQLSERVER_PORT=${SQLSERVER_PORT:-1433} MARIADB_PORT=${MARIADB_PORT:-3306} MARIADB_HOST=127.0.0.1
user=${SQLSERVER_USER:-sa}
pass=${SQLSERVER_PASSWORD:-sepa2026}
data=${SQLSERVER_DATA:-/tmp/brivirio-sqlserver}
sock=$data/mariadb.sock
exe=$here/bin/Debug/net48/SqlServer.exe

stop() {
  for p in tds mariadb; do
    if [ -f "$data/$p.pid" ]; then
      pid=$(cat "$data/$p.pid")
      kill "$pid" 2>/dev/null || true
      for _ in $(seq 50); do kill -0 "$pid" 2>/dev/null || break; sleep 0.2; done
      rm -f "$data/$p.pid"
    fi
  done
}

stop
[ "$1" = stop ] && exit 0

mkdir -p "$data"
if [ ! -d "$data/db/mysql" ]; then
  mariadb-install-db --no-defaults --datadir="$data/db" --user="$(id -un)" --lower-case-table-names=1 \
    --skip-test-db > "$data/install.log" 2>&1
fi
mariadbd --no-defaults --datadir="$data/db" --socket="$sock" --port="$MARIADB_PORT" --bind-address=127.0.0.1 \
  --pid-file="$data/mariadb.pid" --lower-case-table-names=1 --user="$(id -un)" --log-error="$data/mariadb.log" \
  --character-set-server=utf8mb4 --collation-server=utf8mb4_general_ci > /dev/null 2>&1 &
for _ in $(seq 100); do mariadb-admin --no-defaults --socket="$sock" -uroot ping >/dev/null 2>&1 && break; sleep 0.2; done

sql() { mariadb --no-defaults --socket="$sock" -uroot "$@"; }
sql -e "CREATE USER IF NOT EXISTS '$user'@'%'; ALTER USER '$user'@'%' IDENTIFIED BY '$pass';
        GRANT ALL ON *.* TO '$user'@'%' WITH GRANT OPTION;"
for f in "$here"/*.sql; do sql < "$f"; done

[ -f "$exe" ] || dotnet build "$here/SqlServer.vbproj" -nologo -v q > "$data/build.log"
nohup mono "$exe" > "$data/tds.log" 2>&1 &
echo $! > "$data/tds.pid"
for _ in $(seq 100); do (exec 3<>"/dev/tcp/127.0.0.1/$SQLSERVER_PORT") 2>/dev/null && break; sleep 0.2; done
echo "SQL Server stand-in: 127.0.0.1,$SQLSERVER_PORT (login $user), MariaDB 127.0.0.1:$MARIADB_PORT"

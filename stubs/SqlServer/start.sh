#!/usr/bin/env bash
# Stand-in for Microsoft SQL Server: starts a MariaDB server (127.0.0.1:13306, a fresh data directory,
# MSSQL sql_mode, case-insensitive names and collation, login sa / Stand1n!) and the TDS stand-in
# (127.0.0.1:14330, bin/SqlServerStandIn.exe) in the background. Does nothing for a port that
# already answers.
set -u
root=$(cd "$(dirname "$0")/../.." && pwd)
dir=/tmp/sqlstub
mkdir -p "$dir"
up() { (exec 3<>"/dev/tcp/127.0.0.1/$1") 2>/dev/null; }
wait_for() { # port, pid of the server that should answer there
  for _ in $(seq 1 150); do up "$1" && return 0; kill -0 "$2" 2>/dev/null || break; sleep 0.2; done
  echo "port $1 does not answer" >&2; return 1; }
if ! up 13306; then
  opts=(--no-defaults --datadir="$dir/mariadb-data" --port=13306 --bind-address=127.0.0.1
    --socket="$dir/mariadb.sock" --pid-file="$dir/mariadb.pid" --log-error="$dir/mariadb.log"
    --sql-mode=MSSQL,NO_BACKSLASH_ESCAPES,STRICT_TRANS_TABLES --lower-case-table-names=1
    --character-set-server=utf8mb4 --collation-server=utf8mb4_general_ci --max-allowed-packet=256M
    --skip-name-resolve --skip-log-bin --innodb-buffer-pool-size=64M --user=root)
  fresh=0
  rm -rf "$dir/mariadb-data"  # each start begins with empty databases
  if [ ! -d "$dir/mariadb-data/mysql" ]; then
    mariadb-install-db --no-defaults --datadir="$dir/mariadb-data" --user=root --lower-case-table-names=1 \
      --auth-root-authentication-method=normal >"$dir/install.log" 2>&1 || { cat "$dir/install.log" >&2; exit 1; }
    fresh=1
  fi
  nohup /usr/sbin/mariadbd "${opts[@]}" >/dev/null 2>&1 &
  echo "$root" >"$dir/mariadb.owner"
  wait_for 13306 $! || { tail -5 "$dir/mariadb.log" >&2; exit 1; }
  if [ "$fresh" = 1 ]; then
    mariadb --no-defaults --socket="$dir/mariadb.sock" -uroot -e "
      CREATE USER IF NOT EXISTS 'sa'@'%' IDENTIFIED BY 'Stand1n!';
      GRANT ALL PRIVILEGES ON *.* TO 'sa'@'%' WITH GRANT OPTION; FLUSH PRIVILEGES;" || exit 1
  fi
fi
if ! up 14330; then
  nohup mono "$root/bin/SqlServerStandIn.exe" 14330 127.0.0.1 13306 >"$dir/standin.log" 2>&1 &
  echo $! >"$dir/standin.pid"
  echo "$root" >"$dir/standin.owner"
  wait_for 14330 "$(cat "$dir/standin.pid")" || { cat "$dir/standin.log" >&2; exit 1; }
fi
exit 0

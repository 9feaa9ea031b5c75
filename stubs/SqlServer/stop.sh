#!/usr/bin/env bash
# Stand-in for Microsoft SQL Server: stops the TDS stand-in and MariaDB, but only those that
# stubs/SqlServer/start.sh of this worktree started (another worktree's servers stay up).
root=$(cd "$(dirname "$0")/../.." && pwd)
dir=/tmp/sqlstub
for s in standin mariadb; do
  if [ -f "$dir/$s.pid" ] && [ "$(cat "$dir/$s.owner" 2>/dev/null)" = "$root" ]; then
    kill "$(cat "$dir/$s.pid")" 2>/dev/null
    rm -f "$dir/$s.pid" "$dir/$s.owner"
  fi
done
exit 0

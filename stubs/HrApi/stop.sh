#!/usr/bin/env bash
# Stand-in for the HR REST API: stops the server that this checkout's start.sh started, if any.
root=$(cd "$(dirname "$0")/../.." && pwd)
pidfile="$root/bin/HrApi.pid"
[ -f "$pidfile" ] || exit 0
kill "$(cat "$pidfile")" 2>/dev/null
rm -f "$pidfile"
exit 0

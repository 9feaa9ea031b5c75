#!/usr/bin/env bash
# Stops the Reguvis stand-in that start.sh started (and only that one).
pidfile=/tmp/reguvis-stub.47311.pid
[ -f "$pidfile" ] && kill "$(cat "$pidfile")" 2>/dev/null
rm -f "$pidfile"
exit 0

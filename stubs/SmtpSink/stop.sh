#!/usr/bin/env bash
# Stops the SMTP sink that this checkout's start.sh started, if any.
pidfile="$(cd "$(dirname "$0")/../.." && pwd)/bin/SmtpSink.pid"
[ -f "$pidfile" ] && kill "$(cat "$pidfile")" 2>/dev/null; rm -f "$pidfile"

#!/usr/bin/env bash
# Stops the SMTP sink that start.sh started.
[ -f /tmp/smtpsink.pid ] && kill "$(cat /tmp/smtpsink.pid)" 2>/dev/null; rm -f /tmp/smtpsink.pid

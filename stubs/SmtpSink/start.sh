#!/usr/bin/env bash
# Starts the SMTP sink (stand-in for a mail server) on 127.0.0.1:${SMTPSINK_PORT:-2525}; mails go
# to ${SMTPSINK_DIR:-/tmp/smtpsink}. Does nothing when the port already answers.
here=$(cd "$(dirname "$0")" && pwd); root=$(cd "$here/../.." && pwd)
port=${SMTPSINK_PORT:-2525}
(exec 3<>/dev/tcp/127.0.0.1/$port) 2>/dev/null && exit 0
nohup mono "$root/bin/SmtpSink.exe" "$port" "${SMTPSINK_DIR:-/tmp/smtpsink}" >/tmp/smtpsink.log 2>&1 &
echo $! > "$root/bin/SmtpSink.pid"
for i in $(seq 50); do (exec 3<>/dev/tcp/127.0.0.1/$port) 2>/dev/null && exit 0; sleep 0.2; done
echo "SMTP sink did not start" >&2; exit 1

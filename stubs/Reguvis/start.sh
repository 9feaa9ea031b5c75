#!/usr/bin/env bash
# Stand-in for the sanction-list download server: starts bin/Reguvis.Stub.exe on localhost:47311
# with the list files of stubs/Reguvis/files (account demo / demo), unless the port already answers.
cd "$(dirname "$0")/../.."
port=47311
(exec 3<>/dev/tcp/localhost/$port) 2>/dev/null && exit 0
nohup mono bin/Reguvis.Stub.exe $port stubs/Reguvis/files demo demo >/tmp/reguvis-stub.log 2>&1 &
echo $! > /tmp/reguvis-stub.$port.pid
for i in $(seq 1 50); do
  (exec 3<>/dev/tcp/localhost/$port) 2>/dev/null && exit 0
  sleep 0.2
done
echo "Reguvis stand-in did not start" >&2
exit 1

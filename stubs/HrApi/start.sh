#!/usr/bin/env bash
# Stand-in for the HR REST API: starts bin/HrApi.exe under Mono on 127.0.0.1:${HRAPI_PORT:-18080}
# with stubs/HrApi/data.json. Does nothing when something already answers on that port.
here=$(cd "$(dirname "$0")" && pwd); root=$(cd "$here/../.." && pwd)
port=${HRAPI_PORT:-18080}
up() { (exec 3<>"/dev/tcp/127.0.0.1/$port") 2>/dev/null; }
up && exit 0
nohup mono "$root/bin/HrApi.exe" "$here/data.json" "http://127.0.0.1:$port/" >"$root/bin/HrApi.log" 2>&1 &
echo $! >"$root/bin/HrApi.pid"
for i in $(seq 1 50); do up && exit 0; sleep 0.2; done
echo "HR API stand-in did not start; see bin/HrApi.log" >&2; exit 1

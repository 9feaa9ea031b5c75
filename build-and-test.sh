#!/usr/bin/env bash
# The one test command: installs what the build and the tests need (Debian packages, the locale
# de_DE.UTF-8), builds the solution into bin/, starts the stand-ins (every stubs/*/start.sh), runs
# all tests under Mono and Xvfb, stops the stand-ins again and ends with the line "N passed, N failed".
set -u
cd "$(dirname "$0")"
root=$(pwd)
need=""
for p in mono-complete xvfb xauth mariadb-server gcc locales; do
  dpkg -s "$p" >/dev/null 2>&1 || need="$need $p"
done
if [ -n "$need" ]; then
  apt-get update -qq && DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $need >/dev/null || exit 1
fi
# The code parses German dates and numbers, and Mono writes text in the locale's encoding.
if ! locale -a 2>/dev/null | grep -qi '^de_DE\.utf-\?8$'; then
  sed -i 's/^# *\(de_DE.UTF-8 UTF-8\)/\1/' /etc/locale.gen && locale-gen >/dev/null || exit 1
fi
export LANG=de_DE.UTF-8 MONO_IOMAP=all
dotnet build Solution.slnx -nologo -v q -clp:ErrorsOnly || { echo "0 passed, 1 failed"; exit 1; }
for s in stubs/*/start.sh; do [ -f "$s" ] && { bash "$s" || { echo "0 passed, 1 failed"; exit 1; }; }; done
runner=$(ls -d "${NUGET_PACKAGES:-$HOME/.nuget/packages}"/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe)
mkdir -p tests/results
rm -f tests/results/*.xml
# One Mono process an assembly: the threads that one leaves must not meet the next.
# Such a process can end without results: Mono 6.8 can abort (a runtime assertion) when the run ends
# threads, and the runner can hang for good as it unloads the tests' AppDomain after the last test
# (xunit's disposal starts a timer just then, the unload aborts Mono's timer thread inside its sort,
# the runner's handler for that exception calls Environment.Exit, and the unload waits for that
# thread). A process still there a minute after its "Finished:" line is ended.
run_assembly() {
  local t=$1 out=tests/results/$1.out since=""
  xvfb-run -a mono "$runner" bin/$t.dll -noshadow -parallel none -xml tests/results/$t.xml > "$out" 2>&1 &
  local pid=$!
  tail -n +1 -f --pid=$pid "$out" &
  while kill -0 $pid 2>/dev/null; do
    sleep 2
    if [ -z "$since" ]; then
      grep -q "Finished: *$t\$" "$out" && since=$SECONDS
    elif [ $((SECONDS - since)) -ge 60 ]; then
      echo "$t: the Mono process still runs a minute after its last test; ending it"
      pkill -KILL -P $pid -x mono
      break
    fi
  done
  wait
}
for t in tests.vb tests.cs; do
  run_assembly $t
  # A run without results is repeated once, unless it has already reported a failing test.
  if [ ! -s tests/results/$t.xml ] && ! grep -q '\[FAIL\]' tests/results/$t.out; then
    echo "$t: the Mono process ended without results; running it once more"
    run_assembly $t
  fi
  [ -s tests/results/$t.xml ] || echo "<assembly name=\"$t\" total=\"1\" failed=\"1\" />" > tests/results/$t.xml
done
for s in stubs/*/stop.sh; do [ -f "$s" ] && bash "$s"; done
read -r total failed skipped < <(cat tests/results/*.xml | grep -o '<assembly [^>]*' | awk '
  { for (i = 1; i <= NF; i++) { split($i, kv, "="); gsub(/"/, "", kv[2]);
      if (kv[1] == "total") t += kv[2]; if (kv[1] == "failed" || kv[1] == "errors") f += kv[2];
      if (kv[1] == "skipped") s += kv[2] } }
  END { print t + 0, f + 0, s + 0 }')
echo "$((total - failed - skipped)) passed, $failed failed"
[ "$failed" -eq 0 ] && [ "$total" -gt 0 ]

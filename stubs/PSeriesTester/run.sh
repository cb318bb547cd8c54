#!/usr/bin/env bash
# Starts the P-series tester stand-in (stubs/PSeriesTester) in the background: it makes a pseudo-terminal pair and
# answers the tester's serial exchange on it; the program side of the pair is linked as the port the MCE run opens.
#   stubs/PSeriesTester/run.sh [link]   start (link: argument, else $PSERIES_PORT, else /tmp/PSeriesTester/COM1)
#   stubs/PSeriesTester/run.sh stop     stop the one this script started
# Point MCERun's setting SerialPortName at the link with {0} for the port number (/tmp/PSeriesTester/COM{0}).
# Log: out/PSeriesTester/tester.log. PID: out/PSeriesTester/tester.pid
set -euo pipefail
here="$(cd "$(dirname "$0")" && pwd)"
root="$(cd "$here/../.." && pwd)"
out="$root/out/PSeriesTester"
pidfile="$out/tester.pid"

if [ "${1:-}" = "stop" ]; then
  if [ -f "$pidfile" ]; then kill "$(cat "$pidfile")" 2>/dev/null || true; rm -f "$pidfile"; fi
  exit 0
fi

link="${1:-${PSERIES_PORT:-/tmp/PSeriesTester/COM1}}"
if [ ! -f "$out/PSeriesTester.exe" ]; then
  dotnet build "$root/stubs/PSeriesTester/PSeriesTester.csproj" -nologo -v q >/dev/null
fi
if [ -f "$pidfile" ] && kill -0 "$(cat "$pidfile")" 2>/dev/null; then
  echo "P-series tester stand-in already running (pid $(cat "$pidfile"))"
  exit 0
fi
mkdir -p "$(dirname "$link")"
nohup mono "$out/PSeriesTester.exe" "$link" >"$out/tester.log" 2>&1 &
echo $! >"$pidfile"
for _ in $(seq 1 50); do
  if [ -e "$link" ]; then echo "P-series tester stand-in on $link (pid $(cat "$pidfile"))"; exit 0; fi
  if ! kill -0 "$(cat "$pidfile")" 2>/dev/null; then cat "$out/tester.log" >&2; exit 1; fi
  sleep 0.2
done
echo "P-series tester stand-in did not start; see $out/tester.log" >&2
exit 1

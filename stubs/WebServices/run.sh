#!/usr/bin/env bash
# Starts the web services stand-in (stubs/WebServices) in the background on 127.0.0.1 and waits until it listens.
#   stubs/WebServices/run.sh [port]   start (port: argument, else $WEBSERVICES_PORT, else 8096)
#   stubs/WebServices/run.sh stop     stop the one this script started
# Data: $WEBSERVICES_DATA (default out/WebServices/data). Log: out/WebServices/webservices.log. PID: out/WebServices/webservices.pid
set -euo pipefail
here="$(cd "$(dirname "$0")" && pwd)"
root="$(cd "$here/../.." && pwd)"
out="$root/out/WebServices"
pidfile="$out/webservices.pid"

if [ "${1:-}" = "stop" ]; then
  if [ -f "$pidfile" ]; then kill "$(cat "$pidfile")" 2>/dev/null || true; rm -f "$pidfile"; fi
  exit 0
fi

port="${1:-${WEBSERVICES_PORT:-8096}}"
data="${WEBSERVICES_DATA:-$out/data}"

if [ ! -f "$out/WebServices.dll" ] || [ -n "$(find "$here" -name '*.cs' -newer "$out/WebServices.dll" -print -quit)" ]; then
  dotnet build "$here/WebServices.csproj" -nologo -v q >/dev/null
fi
if [ -f "$pidfile" ] && kill -0 "$(cat "$pidfile")" 2>/dev/null; then
  echo "Web services stand-in already running (pid $(cat "$pidfile"))"
  exit 0
fi

mkdir -p "$data"
nohup dotnet "$out/WebServices.dll" --port "$port" --data "$data" >"$out/webservices.log" 2>&1 &
echo $! >"$pidfile"
for _ in $(seq 1 100); do
  if (exec 3<>"/dev/tcp/127.0.0.1/$port") 2>/dev/null; then
    echo "Web services stand-in listening on 127.0.0.1:$port (pid $(cat "$pidfile"))"
    exit 0
  fi
  if ! kill -0 "$(cat "$pidfile")" 2>/dev/null; then cat "$out/webservices.log" >&2; exit 1; fi
  sleep 0.2
done
echo "Web services stand-in did not start; see $out/webservices.log" >&2
exit 1

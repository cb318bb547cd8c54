#!/usr/bin/env bash
# Starts the update web API stand-in (stubs/UpdateServer) in the background on 127.0.0.1 and waits until it listens.
#   stubs/UpdateServer/run.sh [port]   start (port: argument, else $UPDATESERVER_PORT, else 8095, the port of install/Updater/ref/Updater.cfg)
#   stubs/UpdateServer/run.sh stop     stop the one this script started
# Data: $UPDATESERVER_DATA (default out/UpdateServer/data). Log: out/UpdateServer/updateserver.log. PID: out/UpdateServer/updateserver.pid
set -euo pipefail
here="$(cd "$(dirname "$0")" && pwd)"
root="$(cd "$here/../.." && pwd)"
out="$root/out/UpdateServer"
pidfile="$out/updateserver.pid"

if [ "${1:-}" = "stop" ]; then
  if [ -f "$pidfile" ]; then kill "$(cat "$pidfile")" 2>/dev/null || true; rm -f "$pidfile"; fi
  exit 0
fi

port="${1:-${UPDATESERVER_PORT:-8095}}"
data="${UPDATESERVER_DATA:-$out/data}"

if [ ! -f "$out/UpdateServer.dll" ] || [ -n "$(find "$here" -name '*.cs' -newer "$out/UpdateServer.dll" -print -quit)" ]; then
  dotnet build "$here/UpdateServer.csproj" -nologo -v q >/dev/null
fi
if [ -f "$pidfile" ] && kill -0 "$(cat "$pidfile")" 2>/dev/null; then
  echo "Update server stand-in already running (pid $(cat "$pidfile"))"
  exit 0
fi

mkdir -p "$data"
nohup dotnet "$out/UpdateServer.dll" --port "$port" --data "$data" >"$out/updateserver.log" 2>&1 &
echo $! >"$pidfile"
for _ in $(seq 1 100); do
  if (exec 3<>"/dev/tcp/127.0.0.1/$port") 2>/dev/null; then
    echo "Update server stand-in listening on 127.0.0.1:$port (pid $(cat "$pidfile"))"
    exit 0
  fi
  if ! kill -0 "$(cat "$pidfile")" 2>/dev/null; then cat "$out/updateserver.log" >&2; exit 1; fi
  sleep 0.2
done
echo "Update server stand-in did not start; see $out/updateserver.log" >&2
exit 1

#!/usr/bin/env bash
# Starts the Firebase Cloud Messaging stand-in (stubs/Fcm) in the background on 127.0.0.1 and waits until it listens.
#   stubs/Fcm/run.sh [port]   start (port: argument, else 8097, the port of FCM:SendUrl in 009's Web.config)
#   stubs/Fcm/run.sh stop     stop the one this script started
# Log: out/Fcm/fcm.log. PID: out/Fcm/fcm.pid
set -euo pipefail
here="$(cd "$(dirname "$0")" && pwd)"
root="$(cd "$here/../.." && pwd)"
out="$root/out/Fcm"
pidfile="$out/fcm.pid"

if [ "${1:-}" = "stop" ]; then
  if [ -f "$pidfile" ]; then kill "$(cat "$pidfile")" 2>/dev/null || true; rm -f "$pidfile"; fi
  exit 0
fi

port="${1:-8097}"
if [ ! -f "$out/Fcm.dll" ] || [ -n "$(find "$here" -name '*.cs' -newer "$out/Fcm.dll" -print -quit)" ]; then
  dotnet build "$here/Fcm.csproj" -nologo -v q >/dev/null
fi
if [ -f "$pidfile" ] && kill -0 "$(cat "$pidfile")" 2>/dev/null; then
  echo "FCM stand-in already running (pid $(cat "$pidfile"))"
  exit 0
fi
mkdir -p "$out"
nohup dotnet "$out/Fcm.dll" --port "$port" >"$out/fcm.log" 2>&1 &
echo $! >"$pidfile"
for _ in $(seq 1 100); do
  if (exec 3<>"/dev/tcp/127.0.0.1/$port") 2>/dev/null; then
    echo "FCM stand-in listening on 127.0.0.1:$port (pid $(cat "$pidfile"))"
    exit 0
  fi
  if ! kill -0 "$(cat "$pidfile")" 2>/dev/null; then cat "$out/fcm.log" >&2; exit 1; fi
  sleep 0.2
done
echo "FCM stand-in did not start; see $out/fcm.log" >&2
exit 1

#!/usr/bin/env bash
# Starts the SQL Server stand-in (stubs/SqlServer) in the background on 127.0.0.1 and waits until it listens.
#   stubs/SqlServer/run.sh [port]      start (port: argument, else $SQLSERVER_PORT, else 14330)
#   stubs/SqlServer/run.sh stop        stop the one this script started
# Data: $SQLSERVER_DATA (default out/SqlServer/data). Log: out/SqlServer/sqlserver.log. PID: out/SqlServer/sqlserver.pid
set -euo pipefail
here="$(cd "$(dirname "$0")" && pwd)"
root="$(cd "$here/../.." && pwd)"
out="$root/out/SqlServer"
pidfile="$out/sqlserver.pid"

if [ "${1:-}" = "stop" ]; then
  if [ -f "$pidfile" ]; then kill "$(cat "$pidfile")" 2>/dev/null || true; rm -f "$pidfile"; fi
  exit 0
fi

port="${1:-${SQLSERVER_PORT:-14330}}"
data="${SQLSERVER_DATA:-$out/data}"

if [ ! -f "$out/SqlServer.dll" ] || [ -n "$(find "$here" -name '*.cs' -newer "$out/SqlServer.dll" -print -quit)" ]; then
  dotnet build "$here/SqlServer.csproj" -nologo -v q >/dev/null
fi

if [ -f "$pidfile" ] && kill -0 "$(cat "$pidfile")" 2>/dev/null; then
  echo "SQL Server stand-in already running (pid $(cat "$pidfile"))"
  exit 0
fi

mkdir -p "$data"
nohup dotnet "$out/SqlServer.dll" --port "$port" --data "$data" >"$out/sqlserver.log" 2>&1 &
echo $! >"$pidfile"
for _ in $(seq 1 100); do
  if (exec 3<>"/dev/tcp/127.0.0.1/$port") 2>/dev/null; then
    echo "SQL Server stand-in listening on 127.0.0.1:$port (pid $(cat "$pidfile"))"
    exit 0
  fi
  if ! kill -0 "$(cat "$pidfile")" 2>/dev/null; then cat "$out/sqlserver.log" >&2; exit 1; fi
  sleep 0.2
done
echo "SQL Server stand-in did not start; see $out/sqlserver.log" >&2
exit 1

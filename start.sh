#!/usr/bin/env bash
# Starts the program the way its users start it, against the vendor-API stand-in (stubs/ApiServer):
# the stand-in on a free port of 127.0.0.1 with its data folder, then the program under Mono
# (under Xvfb where there is no display), pointed at the stand-in through WELRODEX_API_SERVER.
# Usage: bash start.sh [program arguments]
#   WELRODEX_API_DATA  the stand-in's data folder (default stubs/ApiServer/data, kept between runs)
set -e
ROOT="$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)"
DATA="${WELRODEX_API_DATA:-$ROOT/stubs/ApiServer/data}"
EXE="$ROOT/004_WelroDex/src/bin/Release/net48/WelroDex.exe"
if [ ! -f "$EXE" ]; then
  dotnet build "$ROOT/004_WelroDex/src/App.vbproj" -c Release >&2
fi

# The first port from 8443 up that nothing listens on.
PORT=8443
while (exec 3<>"/dev/tcp/127.0.0.1/$PORT") 2>/dev/null; do PORT=$((PORT + 1)); done

LOG="$(mktemp)"
bash "$ROOT/stubs/ApiServer/start.sh" "$PORT" "$DATA" >"$LOG" 2>&1 &
API=$!
trap 'kill "$API" 2>/dev/null; rm -f "$LOG"' EXIT
until grep -q '^https://' "$LOG"; do
  if ! kill -0 "$API" 2>/dev/null; then cat "$LOG" >&2; exit 1; fi
  sleep 0.5
done

# The program reads dates day first (its start checks this), as in Australia.
export MONO_IOMAP=all WELRODEX_API_SERVER="localhost:$PORT" LANG=en_AU.UTF-8
if [ -n "$DISPLAY" ]; then
  mono "$EXE" "$@"
else
  xvfb-run -a mono "$EXE" "$@"
fi

#!/usr/bin/env bash
# Starts the stand-in update server on 127.0.0.1:8765, builds GameLauncher, puts the stand-in client.exe
# beside it and opens it (under xvfb-run where there is no display); the server stops when the launcher closes.
set -e
cd "$(dirname "$0")"
python3 -m http.server 8765 --bind 127.0.0.1 --directory stubs/server >/dev/null 2>&1 &
trap "kill $!" EXIT
dotnet build src -c Release
cp stubs/client/client.exe src/bin/Release/net48/
if [ -z "${DISPLAY:-}" ]; then run="xvfb-run -a"; fi
MONO_IOMAP=all ${run:-} mono src/bin/Release/net48/GameLauncher.exe

#!/usr/bin/env bash
# Builds Radios and starts it under Mono with its stand-in from stubs/ for the search API, on a free
# loopback port, reached through http_proxy.
set -e
cd "$(dirname "$0")"
dotnet build -v q Radios.slnx
bin=bin/Debug/net48
port=$(python3 -c 'import socket; s = socket.socket(); s.bind(("127.0.0.1", 0)); print(s.getsockname()[1])')
mono stubs/RadioBrowser/$bin/RadioBrowser.exe "$port" &
trap 'kill $!' EXIT
http_proxy=http://127.0.0.1:$port mono src/$bin/Radios.exe

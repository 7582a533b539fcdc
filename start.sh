#!/usr/bin/env bash
# Builds Radios and starts it under Mono with its stand-ins from stubs/: the search API stand-in on a
# free loopback port, reached through http_proxy, and the VLC stand-in registered as VLC registers
# itself, in Mono's registry under .mono-registry/.
set -e
cd "$(dirname "$0")"
dotnet build -v q Radios.slnx
bin=bin/Debug/net48
vlc="$PWD/stubs/VLC/$bin/"
mkdir -p .mono-registry/LocalMachine/software/videolan/vlc
printf '<values>\n<value name="InstallDir" type="string">%s</value>\n</values>\n' "$vlc" > .mono-registry/LocalMachine/software/videolan/vlc/values.xml
port=$(python3 -c 'import socket; s = socket.socket(); s.bind(("127.0.0.1", 0)); print(s.getsockname()[1])')
mono stubs/RadioBrowser/$bin/RadioBrowser.exe "$port" &
trap 'kill $!' EXIT
http_proxy=http://127.0.0.1:$port MONO_REGISTRY_PATH="$PWD/.mono-registry" MONO_IOMAP=all mono src/$bin/Radios.exe

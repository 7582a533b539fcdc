#!/usr/bin/env bash
# Builds Radios and starts it under Mono.
set -e
cd "$(dirname "$0")"
dotnet build -v q Radios.slnx
bin=bin/Debug/net48
mono src/$bin/Radios.exe

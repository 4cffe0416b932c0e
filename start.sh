#!/usr/bin/env bash
# Builds the program (with its stand-ins) and starts the wizard under Mono; the arguments are the
# wizard's own (-force, -a, -c <switch> <ip>, -s:<session> -u:<user>).
set -eu
cd "$(dirname "$0")"
dotnet build 001_drariFen/src/drariFen.vbproj -nologo -v q
cd 001_drariFen/src/bin/Debug/net48
MONO_IOMAP=all exec mono drariFen.exe "$@"

#!/usr/bin/env bash
# Starts the program: builds it, brings up the stand-ins in stubs/ and MariaDB, then runs App.exe under
# Mono with the given switches (none: the settings window, under xvfb-run when there is no display).
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build 001_GarnoTor/src/App.vbproj -nologo -v q -clp:ErrorsOnly
# The program reaches the SMS gateway stand-in as its proxy; the build above reaches NuGet without it.
export http_proxy=http://127.0.0.1:18080
bash stubs/services.sh start
trap 'bash stubs/services.sh stop' EXIT
run=(mono)
if [ $# -eq 0 ] && [ -z "${DISPLAY:-}" ]; then run=(xvfb-run -a mono); fi
"${run[@]}" 001_GarnoTor/src/bin/Debug/net48/App.exe "$@"

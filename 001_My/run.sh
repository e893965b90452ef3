#!/usr/bin/env bash
# Starts 001_My against the local stand-in server: builds App.exe, starts stubs/Server, points the program's one
# server setting (HKCU\Software\LanlenixInfo\LanlenixTogether, value 서버주소) at it in Mono's registry, then runs
# the program under Xvfb (or on $DISPLAY when one is set). With the setting empty the code's own addresses are used.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build src/App.vbproj -nologo -v:q
bash ../stubs/Server/start.sh
. ../setreg.sh
setreg software/lanlenixinfo/lanlenixtogether 서버주소 "http://127.0.0.1:${STUB_SERVER_PORT:-8099}"

cd src/bin/Debug/net48
export MONO_IOMAP=all
if [ -n "${DISPLAY:-}" ]; then exec mono App.exe "$@"; fi
exec xvfb-run -a mono App.exe "$@"

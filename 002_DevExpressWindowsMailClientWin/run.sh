#!/usr/bin/env bash
# Starts 002 against the local stand-in server: builds the program, starts stubs/Server, points the program's
# server settings (HKCU\Software\EasyEdu\Main, HKCU\Software\LanleNix\Chat) at it in Mono's registry, then runs the
# program under Xvfb (or on $DISPLAY when one is set). Arguments go to the program ("<grade> <class> <key>").
# CHAT_PUSH=0 leaves the chat on polling instead of the push hub.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build src/DevExpressWindowsMailClientWin.vbproj -nologo -v:q
bash ../stubs/Server/start.sh
web="http://127.0.0.1:${STUB_SERVER_PORT:-8099}"
. ../setreg.sh
main=software/easyedu/main
setreg $main ServerUrl "$web"
setreg $main DbUrl "$web/"
setreg $main UpdateUrl "$web/down/"
setreg $main FileServerHost 127.0.0.1
setreg $main FileServerPort "${STUB_SERVER_PORT:-8099}"
setreg $main UploadHost 127.0.0.1
setreg $main UploadPort "${STUB_UPLOAD_PORT:-3800}"
setreg $main DownloadHost 127.0.0.1
setreg $main DownloadPort "${STUB_SERVER_PORT:-8099}"
setreg $main YemunUrl "$web/queryvb6.php"
setreg $main MessengerHost 127.0.0.1
setreg $main MessengerIpUrl "$web/together/webip.txt"
setreg $main SchoolUpdateUrl "$web/schoolupdate.php"
setreg $main UsageUrl "$web/ez_usage_sync.php"
setreg $main HaksaDraftUrl "$web/haksa_draft.php"
setreg $main QnaUrl "$web/qna_add.php"
if [ "${CHAT_PUSH:-1}" = 1 ]; then
  setreg software/lanlenix/chat ServerUrl "http://127.0.0.1:${STUB_HUB_PORT:-8098}/chathub"
else
  setreg software/lanlenix/chat ServerUrl ""
fi

cd src/bin/Debug/net48
export MONO_IOMAP=all
if [ -n "${DISPLAY:-}" ]; then exec mono DevExpressWindowsMailClientWin.exe "$@"; fi
exec xvfb-run -a mono DevExpressWindowsMailClientWin.exe "$@"

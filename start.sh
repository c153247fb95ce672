#!/usr/bin/env bash
# Starts one of the two programs from the build folder bin/ under Mono:
#   bash start.sh service   the automatic service, with the SQL Server stand-in (stubs/tds_server.py,
#                           database bin/remote.db) and the mail server (aiosmtpd, mails in bin/mail)
#   bash start.sh viewer    the log viewer, beside the service (same folder, same local database)
# Without a screen ($DISPLAY unset) it starts Xvfb on :99. The SMS modem stand-in (bin/libsms.so)
# answers on port $SMS_STUB_PORT (default 3) and keeps its files in $SMS_STUB_DIR (default bin/).
set -u
cd "$(dirname "$0")"
[ -f bin/workplanservice.exe ] || dotnet build 001_workplanservicelogview/src/workplanservicelogview.vbproj -nologo -v q || exit 1
if [ -z "${DISPLAY:-}" ]; then
  export DISPLAY=:99
  pgrep -f "Xvfb :99" >/dev/null || { Xvfb :99 -screen 0 1280x1024x24 & sleep 1; }
fi
export MONO_IOMAP=all SMS_STUB_DIR=${SMS_STUB_DIR:-$PWD/bin}
case "${1:-}" in
  service)
    python3 stubs/tds_server.py --schema bin/remote.sql --db bin/remote.db & tds=$!
    /usr/bin/python3 -m aiosmtpd -n -l localhost:1025 -c aiosmtpd.handlers.Mailbox bin/mail & smtp=$!
    sleep 1
    (cd bin && mono workplanservice.exe)
    kill $tds $smtp ;;
  viewer)
    cd bin && exec mono workplanservicelogview.exe ;;
  *) echo "usage: bash start.sh service|viewer"; exit 2 ;;
esac

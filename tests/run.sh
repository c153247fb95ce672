#!/usr/bin/env bash
# Builds both programs and the tests, starts the stand-ins the tests need (SQL Server stand-in on
# localhost:1433 with a new database, aiosmtpd on localhost:1025, Xvfb with the openbox window
# manager when there is no screen: minimising needs a window manager) and
# runs the tests under Mono. The last line is "N passed, N failed".
set -u
cd "$(dirname "$0")/.."
dotnet build tests/workplan.tests.vbproj -nologo -v q || { echo "0 passed, 1 failed"; exit 1; }
work=$(mktemp -d)
export SMS_STUB_DIR=$work MAIL_DIR=$work/mail MONO_IOMAP=all
python3 stubs/tds_server.py --schema bin/remote.sql --db "$work/remote.db" & tds=$!
/usr/bin/python3 -m aiosmtpd -n -l localhost:1025 -c aiosmtpd.handlers.Mailbox "$work/mail" & smtp=$!
xvfb=
if [ -z "${DISPLAY:-}" ]; then
  Xvfb :97 -screen 0 1280x1024x24 & xvfb=$!
  export DISPLAY=:97
  sleep 1
  openbox & xvfb="$xvfb $!"
fi
sleep 2
rm -f bin/config.mdb
(cd bin && mono --debug nunit3-console.exe workplan.tests.dll --inprocess --noresult --workers=1) | tee "$work/out.txt"
kill $tds $smtp $xvfb 2>/dev/null
passed=$(sed -n 's/.*Test Count: [0-9]*, Passed: \([0-9]*\), Failed: \([0-9]*\).*/\1/p' "$work/out.txt")
failed=$(sed -n 's/.*Test Count: [0-9]*, Passed: \([0-9]*\), Failed: \([0-9]*\).*/\2/p' "$work/out.txt")
[ -n "$passed" ] || { passed=0; failed=1; }
echo "$passed passed, $failed failed"
[ "$failed" = 0 ]

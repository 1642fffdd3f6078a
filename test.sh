#!/usr/bin/env bash
# Builds Smartcat.sln and runs the tests under Mono and Xvfb on a clean clone.
# Installs what a new Debian machine lacks (stubs/prepare.sh), starts the database stand-in, prints "N passed, N failed" from xunit's XML result
# and exits non-zero on a build error or a failed test.
set -u
cd "$(dirname "$0")"
root=$(pwd)

stubs/prepare.sh || exit 1

dotnet build Smartcat.sln -c Release -nologo -v q || exit 1
out=tests/Smartcat.Tests/bin/Release/net48
stubs/unlha32/build.sh "$out" >/dev/null || exit 1

# the SmartCat database stand-in, fresh for the tests and stopped by pid at the end; one that
# already serves the program's port (started by ./start.sh) is used as it is
if ! (exec 3<>/dev/tcp/127.0.0.1/59626) 2>/dev/null; then
  export SMARTCAT_DB_DIR=/tmp/smartcat-db-test
  SMARTCAT_DB_RESET=1 stubs/smartcat-db/start.sh >/dev/null || exit 1
  trap 'stubs/smartcat-db/stop.sh 2>/dev/null' EXIT
fi
# the tests' printers (CUPS queues printing to nothing), there from the first test on
stubs/cups/start.sh || exit 1
export PATH="$root/stubs/bin:$PATH"

packages=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: *//')
# the runner is started from the test folder and runs the tests in its own application domain
# (whose base directory, unlike a new domain's under Mono, ends in a separator, as the program's
# does), so that the program under test, copied there with its data files, finds them as it
# does beside its own exe
cp "$packages"/xunit.runner.console/2.9.3/tools/net472/* "$out/"
runner="$out/xunit.console.exe"
results="$root/results.xml"
rm -f "$results"
export MONO_IOMAP=all
export SMARTCAT_MAIL_LOG=/tmp/smartcat-mail-test.log
rm -f "$SMARTCAT_MAIL_LOG"
stubs/mail/with-mail-sink.sh xvfb-run -a -s "-noreset -screen 0 1280x1024x24" mono "$runner" "$out/Smartcat.Tests.dll" -nologo -noshadow -appdomains denied -xml "$results"
rc=$?
[ -f "$SMARTCAT_MAIL_LOG.pid" ] && kill "$(cat "$SMARTCAT_MAIL_LOG.pid")" 2>/dev/null && rm -f "$SMARTCAT_MAIL_LOG.pid"

[ -f "$results" ] || { echo "0 passed, 1 failed"; exit 1; }
python3 - "$results" <<'PY'
import sys, xml.etree.ElementTree as E
a = list(E.parse(sys.argv[1]).getroot().iter('assembly'))
n = lambda k: sum(int(x.get(k, 0)) for x in a)
print(f"{n('passed')} passed, {n('failed') + n('errors')} failed, {n('skipped')} skipped")
PY
exit $rc

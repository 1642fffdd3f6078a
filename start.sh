#!/usr/bin/env bash
# Builds the program and starts it under Mono (MONO_IOMAP=all for its backslash paths): the
# SmartCat database stand-in is started when it isn't running, the Windows-program stand-ins in
# stubs/bin come first on PATH, and the program runs through a copy of the mono binary named like
# it (a copy, not a symlink: only then is the process name the program's own, which Main's
# single-instance check counts). It opens on $DISPLAY, or under xvfb-run where there is none.
# Mail goes to the local SMTP sink of stubs/mail/with-mail-sink.sh (printed to
# /tmp/smartcat-mail.log) when AllowSendMail.txt stands beside the exe.
set -u
cd "$(dirname "$0")"
root=$(pwd)

stubs/prepare.sh || exit 1
dotnet build 001_NorrotoSsSmartcat/src/NorrotoSsSmartcat.vbproj -c Release -nologo -v q || exit 1
bin=001_NorrotoSsSmartcat/src/bin/Release/net48
stubs/unlha32/build.sh "$bin" >/dev/null || exit 1
stubs/smartcat-db/start.sh >/dev/null || exit 1

export PATH="$root/stubs/bin:$PATH" MONO_IOMAP=all
mono=$(command -v mono-sgen || command -v mono)
cmp -s "$mono" "$bin/NorrotoSsSmartcat" || cp "$mono" "$bin/NorrotoSsSmartcat"
cd "$bin"
if [ -n "${DISPLAY:-}" ]; then
  exec "$root/stubs/mail/with-mail-sink.sh" ./NorrotoSsSmartcat NorrotoSsSmartcat.exe "$@"
fi
exec "$root/stubs/mail/with-mail-sink.sh" xvfb-run -a -s "-screen 0 1280x1024x24" ./NorrotoSsSmartcat NorrotoSsSmartcat.exe "$@"

#!/usr/bin/env bash
# Stand-in for the mail server the program sends to (the constant host smtp.mail.example):
# starts a local SMTP sink on 127.0.0.1:25 when none listens there (Python's smtpd
# DebuggingServer, each message printed to $SMARTCAT_MAIL_LOG, default /tmp/smartcat-mail.log;
# its pid goes to that file's name + .pid), then runs the command given in a mount namespace of
# its own where /etc/hosts also maps smtp.mail.example to 127.0.0.1. The program is not changed.
# A sink already running is used as it is; /tmp/smartcat-mail-sink names its log, which the
# command gets as SMARTCAT_MAIL_LOG.
# Usage: with-mail-sink.sh COMMAND [ARGS...]        (needs root for port 25 and unshare)
set -u
export SMARTCAT_MAIL_LOG=${SMARTCAT_MAIL_LOG:-/tmp/smartcat-mail.log}
if ! (exec 3<>/dev/tcp/127.0.0.1/25) 2>/dev/null; then
  python3 -u -m smtpd -n -c DebuggingServer 127.0.0.1:25 >>"$SMARTCAT_MAIL_LOG" 2>/dev/null &
  echo $! >"$SMARTCAT_MAIL_LOG.pid"
  echo "$SMARTCAT_MAIL_LOG" >/tmp/smartcat-mail-sink
  for _ in $(seq 50); do (exec 3<>/dev/tcp/127.0.0.1/25) 2>/dev/null && break; sleep 0.1; done
elif [ -f /tmp/smartcat-mail-sink ]; then
  SMARTCAT_MAIL_LOG=$(cat /tmp/smartcat-mail-sink)
fi
hosts=$(mktemp)
cat /etc/hosts >"$hosts"
echo "127.0.0.1 smtp.mail.example" >>"$hosts"
exec unshare -m sh -c 'mount --bind "$0" /etc/hosts && exec "$@"' "$hosts" "$@"

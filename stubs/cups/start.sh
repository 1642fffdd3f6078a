#!/usr/bin/env bash
# Printers for the tests of print settings: starts the CUPS scheduler if it is not running (it is
# left running, like a system service) and adds two printers that print to nothing, with the sizes
# and trays of test-printer.ppd. Needs root and the cups-daemon and cups-client packages
# (stubs/prepare.sh installs them).
set -eu
HERE=$(cd "$(dirname "$0")" && pwd)
running() { [ "$(lpstat -r 2>/dev/null)" = "scheduler is running" ]; }
if ! running; then
  cupsd
  for _ in $(seq 50); do running && break; sleep 0.1; done
fi
for p in SmartcatPrinterA SmartcatPrinterB; do
  if ! lpstat -p "$p" >/dev/null 2>&1; then
    out=$(lpadmin -p "$p" -E -v file:///dev/null -P "$HERE/test-printer.ppd" 2>&1) || { echo "$out" >&2; exit 1; }
  fi
done

#!/usr/bin/env bash
# Installs the Debian packages that the program, its stand-ins and its tests need and that a new
# machine lacks: Mono, Xvfb, PostgreSQL (database stand-in), jlha-utils and gcc (Unlha32
# stand-in), xdg-utils (folder and mail-draft opening), xdotool (tests answer dialogs of a
# separate program), fonts-ipafont-gothic (Japanese glyphs, so the screens' Japanese labels and
# messages show as text); CUPS without its recommended desktop services (the tests' printers,
# stubs/cups/start.sh).
set -u
need=()
for p in mono-complete xvfb xauth postgresql jlha-utils gcc libc6-dev xdg-utils xdotool fonts-ipafont-gothic; do
  dpkg -s "$p" >/dev/null 2>&1 || need+=("$p")
done
if [ ${#need[@]} -gt 0 ]; then
  apt-get update -q && DEBIAN_FRONTEND=noninteractive apt-get install -y -q "${need[@]}" || exit 1
fi
lean=()
for p in cups-daemon cups-client; do
  dpkg -s "$p" >/dev/null 2>&1 || lean+=("$p")
done
if [ ${#lean[@]} -gt 0 ]; then
  apt-get update -q && DEBIAN_FRONTEND=noninteractive apt-get install -y -q --no-install-recommends "${lean[@]}" || exit 1
fi

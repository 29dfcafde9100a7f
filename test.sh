#!/usr/bin/env bash
# Builds Financier and its tests and runs them under Mono on a virtual display with a window
# manager (as a desktop has), with an SMTP server on this machine for the program's e-mails.
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
# No sound card: ALSA's null device stands in for it (stubs/asound.conf).
[ -e /dev/snd ] || export ALSA_CONFIG_PATH="/usr/share/alsa/alsa.conf:$(pwd)/stubs/asound.conf"
# The run's profile and mail go under one temporary folder, removed at the end.
export TMPDIR="$(mktemp -d)"
# tests/App.config points the program's SMTP settings at this server.
export FINANCIER_TEST_MAILDIR="$TMPDIR/mail"
mkdir -p "$FINANCIER_TEST_MAILDIR"/{tmp,new,cur}
/usr/bin/python3 -m aiosmtpd -n -l 127.0.0.1:8026 -c aiosmtpd.handlers.Mailbox "$FINANCIER_TEST_MAILDIR" &
smtp=$!
trap 'kill $smtp; rm -rf "$TMPDIR"' EXIT
xvfb-run -a -s "-screen 0 1600x1000x24" sh -c 'matchbox-window-manager -use_titlebar no & sleep 1; dotnet test tests/Financier.Tests.vbproj -nologo -v quiet --logger "console;verbosity=normal" "$@"' test "$@"

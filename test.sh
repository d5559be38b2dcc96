#!/bin/bash
# Builds everything, starts the services that the tests need (the web service, the mail server and
# a display for the message box), runs all tests and stops the services again.
cd "$(dirname "$0")"
dotnet build || exit 1
export REISEKOSTEN_DATEN=$PWD/data
004_ix_Reisekosten_Web/service start || { 004_ix_Reisekosten_Web/service stop; exit 1; }
Xvfb :99 2>/dev/null & xvfb=$!
for i in $(seq 50); do [ -e /tmp/.X11-unix/X99 ] && break; sleep 0.2; done
DISPLAY=:99 dotnet test --no-build
rc=$?
kill $xvfb
004_ix_Reisekosten_Web/service stop
exit $rc

#!/bin/sh
# Starts AlroRia from build/AlroRia (built by test.sh or `dotnet build AlroRia.slnx`).
# The device's Windows folder holds the trial date; Xvfb stands in for a missing screen;
# fonts.conf adds fonts-wine's Tahoma, the device's font.
cd "$(dirname "$0")" || exit 1
export FONTCONFIG_FILE="$PWD/fonts.conf"
cd build/AlroRia || exit 1
[ -d /windows ] || mkdir -p /windows
export MONO_IOMAP=all
if [ -n "$DISPLAY" ]; then exec mono AlroRiaKR.exe "$@"; fi
exec xvfb-run -a -s "-screen 0 640x480x24" mono AlroRiaKR.exe "$@"

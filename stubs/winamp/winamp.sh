#!/bin/sh
# Stand-in for winamp.exe, which Tools starts by its fixed path (stubs/desktop.sh links that path here).
# "Starting" WinAMP writes its state, the file winamp in $USER32_DESKTOP, where the user32 stand-in
# answers WinAMP's window messages from it: a line of numbers (status position current volume balance
# eq-index, then the ten EQ bands and the preamp), then one playlist file a line.
# With /ADD FILE, FILE is also appended to the playlist.
state="$USER32_DESKTOP/winamp"
[ -e "$state" ] || echo "0 0 0 255 0 0 32 32 32 32 32 32 32 32 32 32 32" > "$state"
if [ "$1" = "/ADD" ] && [ -n "$2" ]; then echo "$2" >> "$state"; fi

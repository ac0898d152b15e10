#!/usr/bin/env bash
# Lays the desktop of the user32 and winamp stand-ins and runs the command it is given on it: builds
# stubs/user32/libuser32.so, makes the desktop folder (USER32_DESKTOP if set, else a new temporary
# folder), links WinAMP's fixed path there to stubs/winamp/winamp.sh, then runs the command from inside
# that folder with USER32_DESKTOP and LD_LIBRARY_PATH exported.
set -e
stubs=$(cd "$(dirname "$0")" && pwd)
cc -shared -fPIC -O2 -Wall -o "$stubs/user32/libuser32.so" "$stubs/user32/user32.c"
export USER32_DESKTOP=${USER32_DESKTOP:-$(mktemp -d)}
export LD_LIBRARY_PATH="$stubs/user32${LD_LIBRARY_PATH:+:$LD_LIBRARY_PATH}"
# Mono's Shell tries the path as one file name in the working folder, then with its backslashes as slashes.
mkdir -p "$USER32_DESKTOP/C:/Program Files (x86)/Winamp"
ln -sf "$stubs/winamp/winamp.sh" "$USER32_DESKTOP/C:\\Program Files (x86)\\Winamp\\winamp.exe"
ln -sf "$stubs/winamp/winamp.sh" "$USER32_DESKTOP/C:/Program Files (x86)/Winamp/winamp.exe"
cd "$USER32_DESKTOP"
exec "$@"

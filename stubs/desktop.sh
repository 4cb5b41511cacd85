#!/bin/sh
# Stand-in for the Windows host that Mono lacks, around the command given to it: user32's
# SystemParametersInfoA (libuser32.so, built from user32.c beside this file), the HKCU Run key
# that every Windows has, and where there is no display a desktop with a tray (Xvfb and icewm).
here=$(cd "$(dirname "$0")" && pwd)
gcc -shared -fPIC -o "$here/libuser32.so" "$here/user32.c" || exit 1
export LD_LIBRARY_PATH="$here${LD_LIBRARY_PATH:+:$LD_LIBRARY_PATH}"
mkdir -p "$HOME/.mono/registry/CurrentUser/software/microsoft/windows/currentversion/run"
[ -n "$DISPLAY" ] && exec "$@"
exec xvfb-run -a -s "-screen 0 1024x768x24" sh -c 'icewm & sleep 2; "$@"' sh "$@"

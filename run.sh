#!/usr/bin/env bash
# Starts one of the programs from bin/ under Mono, with the stand-ins of stubs/ started:
#   bash run.sh ralvaRix            (the Product Updater)
#   bash run.sh RalvaRixRenew       (its renewal)
#   bash run.sh AllSystemExample    (the example for 003; host and port may follow)
# Run as root after the build. Without a DISPLAY it opens a virtual one, :99 (Xvfb with the openbox window
# manager, which Mono needs to raise a form's Activated event); look at it with `DISPLAY=:99 import -window root x.png`.
set -euo pipefail
root="$(cd "$(dirname "$0")" && pwd)"
bash "$root/stubs/start-standins.sh" >/dev/null
set -a; . "$root/stubs/standins.env"; set +a
export MONO_IOMAP=all
# The programs start each other as "<folder>\<name>.exe" (ralvaRix -> RalvaRixRenew -> ralvaRix): Mono takes the
# folder before the last "/" as the started program's base, so the assemblies of bin/ are named on MONO_PATH.
export MONO_PATH="$root/bin"
if [ -z "${DISPLAY:-}" ]; then
    export DISPLAY=:99
    if ! xdpyinfo >/dev/null 2>&1; then
        (Xvfb :99 -screen 0 1280x1024x24 >/dev/null 2>&1 &)
        sleep 1
    fi
    # A window manager on this display (any openbox of another display does not count).
    xprop -root _NET_SUPPORTING_WM_CHECK 2>/dev/null | grep -q "window id" || (openbox >/dev/null 2>&1 &)
fi
cd "$root/bin"
exec mono "${1:-ralvaRix}.exe" "${@:2}"

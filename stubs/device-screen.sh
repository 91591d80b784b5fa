#!/bin/sh
# Stand-in for the Windows Mobile device screen: an Xvfb display whose root window reports the
# device's working area of 240x268, which the forms size themselves to. Mono reads the working
# area from _NET_WORKAREA only with Xinerama and RANDR off. The screen itself is larger, since
# Mono places a window a little off the corner. A small window manager (evilwm, no borders) stands
# in for the device's shell, which activates a form when it is tapped and gives the focus back to
# the form below a closed dialog.
# Usage: stubs/device-screen.sh [display]   (default :99); then run with DISPLAY set to it.
DISPLAY_NAME=${1:-:99}
if ! xprop -display "$DISPLAY_NAME" -root >/dev/null 2>&1; then
    Xvfb "$DISPLAY_NAME" -screen 0 320x400x24 -noreset -extension XINERAMA -extension RANDR \
        >/dev/null 2>&1 &
    for i in $(seq 50); do
        xprop -display "$DISPLAY_NAME" -root >/dev/null 2>&1 && break
        sleep 0.1
    done
fi
if ! xprop -display "$DISPLAY_NAME" -root _NET_SUPPORTING_WM_CHECK | grep -q '#'; then
    evilwm -display "$DISPLAY_NAME" -bw 0 >/dev/null 2>&1 &
    for i in $(seq 50); do
        xprop -display "$DISPLAY_NAME" -root _NET_SUPPORTING_WM_CHECK | grep -q '#' && break
        sleep 0.1
    done
fi
xprop -display "$DISPLAY_NAME" -root -f _NET_CURRENT_DESKTOP 32c -set _NET_CURRENT_DESKTOP 0
xprop -display "$DISPLAY_NAME" -root -f _NET_WORKAREA 32c -set _NET_WORKAREA '0, 0, 240, 268'

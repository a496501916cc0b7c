#!/usr/bin/env bash
# Runs the xunit tests from bin/ under Xvfb, with a system tray (trayer) as the start script has.
here="$(cd "$(dirname "$0")/.." && pwd)"
if [ -z "${DISPLAY:-}" ]; then
  exec xvfb-run -a -s "-screen 0 1280x720x24" bash "$0" "$@"
fi
cd "$here/bin" || exit 1
xdotool search --class trayer >/dev/null 2>&1 || { trayer --edge bottom --align right --widthtype pixel --width 64 --height 24 --transparent false & sleep 1; }
# A program that stops answering fails the run after 15 minutes instead of holding CI.
MONO_IOMAP=all timeout -k 10 900 mono "${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe" tests.dll -noshadow -parallel none "$@"
status=$?
# The tests write their own settings here; the start then finds the shipped file again.
cp "$here/boursiScroller/src/boursiScroller.xml" boursiScroller.xml
exit $status

#!/usr/bin/env bash
# Starts the program from bin/ with its stand-ins: the quote and update server (stubs/site), the
# browser (stubs/browser on PATH) and, under Xvfb when there is no display, a system tray (trayer).
here="$(cd "$(dirname "$0")/.." && pwd)"
if [ -z "$DISPLAY" ]; then
  exec xvfb-run -a -s "-screen 0 1280x720x24" bash "$0" "$@"
fi
export PATH="$here/stubs/browser:$PATH" MONO_IOMAP=all
cd "$here/bin" || exit 1
xdotool search --class trayer >/dev/null 2>&1 || { trayer --edge bottom --align right --widthtype pixel --width 64 --height 24 --transparent false & sleep 1; }
curl -s -o /dev/null http://127.0.0.1:18642/update || { mono quoteServer.exe 18642 "$here/stubs/site" & sleep 1; }
exec mono boursiScroller.exe

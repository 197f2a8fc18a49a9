#!/bin/bash
# Starts the Magnifier under Mono, with Mono's dllmap pointing mdlWin32's calls at the stand-in in
# stubs/Win32 (run ./build.sh first). Without a DISPLAY it first starts an Xvfb on :99 with
# Debian's trayer as its system tray, and stops both when the Magnifier exits.
cd "$(dirname "$0")"
if [ -z "$DISPLAY" ]; then
  export DISPLAY=:99
  Xvfb :99 -screen 0 1280x1024x24 & xvfb=$!
  sleep 1
  trayer --edge bottom --align right & tray=$!
fi
MONO_CONFIG=$PWD/stubs/Win32/bin/mono.config mono 002_Magnifier/src/bin/Debug/net48/Magnifier.exe "$@"
rc=$?
[ -n "$xvfb" ] && { kill $tray; wait $tray; kill $xvfb; wait $xvfb; } 2>/dev/null
exit $rc

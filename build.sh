#!/bin/bash
# Builds everything: the Win32 stand-in (a C library, with the Mono config that maps mdlWin32's
# seven entry points to it), then Magnifier.sln. "./build.sh test" then runs the tests under Mono,
# on the X display in DISPLAY (1280x1024, with a system tray), in a temporary HOME.
set -e
cd "$(dirname "$0")"
out=stubs/Win32/bin
mkdir -p $out
gcc -shared -fPIC -O2 -Wall -o $out/libwin32.so stubs/Win32/win32.c -lX11 -lXfixes -l:libcairo.so.2 -l:libgdiplus.so.0
lib=$PWD/$out/libwin32.so
entries() { local dll=$1; shift; echo "  <dllmap dll=\"$dll\">"; for f; do echo "    <dllentry dll=\"$lib\" name=\"$f\" target=\"$f\"/>"; done; echo "  </dllmap>"; }
{ sed '/<\/configuration>/d' /etc/mono/config
  entries user32 GetDesktopWindow GetDC ReleaseDC GetCursorInfo GetIconInfo
  entries gdi32 BitBlt DeleteObject
  echo '</configuration>'; } > $out/mono.config
dotnet build Magnifier.sln -nologo -v q
if [ "$1" = test ]; then
  runner=${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
  home=$(mktemp -d)
  trap 'rm -rf "$home"' EXIT
  env -u XDG_DATA_HOME -u XDG_CONFIG_HOME HOME="$home" MONO_CONFIG="$PWD/$out/mono.config" \
    mono --debug "$runner" tests/bin/Debug/net48/Tests.dll -noappdomain | tee "$home/run.log"
  status=${PIPESTATUS[0]}
  sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\), Skipped: \([0-9]*\).*/\1 \2 \3 \4/p' "$home/run.log" |
    while read -r total errors failed skipped; do echo "$((total - errors - failed - skipped)) passed, $((errors + failed)) failed, $skipped skipped"; done
  exit "$status"
fi

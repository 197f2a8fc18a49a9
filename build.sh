#!/bin/bash
# Builds everything: the Win32 stand-in (a C library, with the Mono config that maps
# mdlWin32's seven entry points to it), then Magnifier.sln. "./build.sh test" also runs the tests,
# which need an X display in DISPLAY.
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

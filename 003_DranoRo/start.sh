#!/usr/bin/env bash
# Builds (incrementally) and starts the manager (DranoRo) under Mono, on an X display: Xvfb :99
# when none is set.
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
exe="$here/src/bin/Release/net48/DranoRo.exe"
if [ -z "${DISPLAY:-}" ]; then
  export DISPLAY=:99
  [ -e /tmp/.X11-unix/X99 ] || { Xvfb :99 -screen 0 1024x768x24 >/dev/null 2>&1 & sleep 2; }
fi
export MONO_IOMAP=all
(cd "$here/src" && dotnet build -c Release -v q -nologo >/dev/null) || { echo "build failed: cd $here/src && dotnet build -c Release" >&2; exit 1; }
exec mono "$exe" "$@"

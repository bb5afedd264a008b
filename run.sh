#!/usr/bin/env bash
# bash run.sh install | test | start: installs what is missing; test also builds and runs all the
# tests under Xvfb; start runs the program under Mono on $DISPLAY (on Xvfb :77 when none is set).
set -e
cd "$(dirname "$0")"
need="mono-devel libmono-system-windows-forms4.0-cil xvfb xauth fonts-droid-fallback"
missing=$(for p in $need; do dpkg -s "$p" >/dev/null 2>&1 || echo "$p"; done)
if [ -n "$missing" ]; then
  sudo=$([ "$(id -u)" = 0 ] || echo sudo)
  $sudo apt-get update -qq
  DEBIAN_FRONTEND=noninteractive $sudo apt-get install -y -qq $missing >/dev/null
fi
[ "$1" = install ] && exit 0
trap 'kill $(jobs -p) 2>/dev/null || true' EXIT
if [ "$1" = test ] || [ -z "$DISPLAY" ]; then
  Xvfb :77 -nolisten tcp >/dev/null 2>&1 &
  export DISPLAY=:77
  sleep 1
fi
case "$1" in
  test) dotnet test tests ;;
  start) dotnet build src && mono src/bin/Debug/net48/RenmeTia.exe ;;
  *) echo "usage: bash run.sh install|test|start" >&2; exit 2 ;;
esac

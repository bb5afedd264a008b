#!/usr/bin/env bash
# bash run.sh install | test | start: installs what is missing; test and start then make the
# throwaway Kerberos realm (stubs/realm.sh) and start the SQL Server stand-in (stubs/) on port 1433;
# test builds and runs all the tests under Xvfb, with the stand-in's data in .run/test-data; start
# runs the program under Mono on $DISPLAY (on Xvfb :77 when none is set), with its data in .run/data.
set -e
cd "$(dirname "$0")"
need="mono-devel libmono-system-windows-forms4.0-cil xvfb xauth fonts-droid-fallback krb5-kdc krb5-admin-server krb5-user"
missing=$(for p in $need; do dpkg -s "$p" >/dev/null 2>&1 || echo "$p"; done)
if [ -n "$missing" ]; then
  sudo=$([ "$(id -u)" = 0 ] || echo sudo)
  $sudo apt-get update -qq
  DEBIAN_FRONTEND=noninteractive $sudo apt-get install -y -qq $missing >/dev/null
fi
case "$1" in
  install) exit 0 ;;
  test|start) ;;
  *) echo "usage: bash run.sh install|test|start" >&2; exit 2 ;;
esac
trap 'kill $(jobs -p) 2>/dev/null || true' EXIT
if [ "$1" = test ] || [ -z "$DISPLAY" ]; then
  Xvfb :77 -nolisten tcp >/dev/null 2>&1 &
  export DISPLAY=:77
  sleep 1
fi
run=$PWD/.run
rm -rf "$run/krb" "$run/test-data"
. stubs/realm.sh
export RENMETIA_DATA=$run/$([ "$1" = test ] && echo test-)data
dotnet build stubs -v q -nologo >/dev/null
dotnet stubs/bin/Debug/net10.0/SqlServerStub.dll "$RENMETIA_DATA" &
until (exec 3<>/dev/tcp/127.0.0.1/1433) 2>/dev/null; do sleep 0.2; done
case "$1" in
  test) dotnet test tests ;;
  start) dotnet build src && mono src/bin/Debug/net48/RenmeTia.exe ;;
esac

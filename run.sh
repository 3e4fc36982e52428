#!/usr/bin/env bash
# Usage: ./run.sh 001|002|003|004|005
# Builds if needed, starts the stand-ins, runs that program under Mono (under Xvfb when there is
# no DISPLAY), and stops the stand-ins when it ends.
set -u
ROOT=$(cd "$(dirname "$0")" && pwd)
. "$ROOT/stubs/standins.sh"

case "${1:-}" in
	001|002|003|005) part="$1_CommChk" ;;
	004) part="004_Telsano" ;;
	*) echo "usage: $0 001|002|003|004|005" >&2; exit 2 ;;
esac
exe="$ROOT/$part/src/bin/Debug/net48/CommChk.exe"

standins_install || exit 1
if [ ! -f "$exe" ] || [ ! -f "$ROOT/build/stubs/libkernel32.so" ]; then
	dotnet build "$ROOT/CommChk.sln" -nologo -v q || exit 1
	standins_build || exit 1
fi
standins_start
trap standins_stop EXIT

cd "$(dirname "$exe")"
if [ -n "${DISPLAY:-}" ]; then
	standins_mono "$exe"
else
	xvfb-run -a env LD_PRELOAD="$ROOT/build/stubs/libkernel32.so" mono "$exe"
fi

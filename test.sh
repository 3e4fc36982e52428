#!/usr/bin/env bash
# Installs what is missing, builds the solution and the stand-ins, starts the stand-ins, runs
# every test suite under Xvfb with Mono, and prints "N passed, N failed" as its last line.
set -u
ROOT=$(cd "$(dirname "$0")" && pwd)
. "$ROOT/stubs/standins.sh"

standins_install || exit 1
dotnet build "$ROOT/CommChk.sln" -nologo -v q || exit 1
standins_build || exit 1
standins_start
trap standins_stop EXIT

passed=0
failed=0
for dll in "$ROOT"/tests/*/bin/Debug/net48/*.Tests.dll; do
	dir=$(dirname "$dll")
	log=$(mktemp)
	# A runner that ends without a summary was ended by Mono itself (now and then a native crash in
	# its X11 layer): that suite runs once more. A failed test is never run again.
	for attempt in 1 2; do
		# A home of its own: Mono's file dialog keeps its last folder in ~/.mono, and one that is
		# gone leaves the dialog, and the tests after it, stuck.
		home=$(mktemp -d)
		cp -r "$ROOT/stubs/update-server/." "$COMMCHK_SITE_DIR"   # as shipped, whatever a crash left
		timeout 600 xvfb-run -a -s "-screen 0 1280x1024x24" \
			env HOME="$home" LD_PRELOAD="$ROOT/build/stubs/libkernel32.so" mono "$dir/xunit.console.exe" "$dll" -nologo 2>&1 | tee "$log"
		rm -rf "$home"
		summary=$(grep -E "Total: [0-9]+, Errors: [0-9]+, Failed: [0-9]+, Skipped: [0-9]+" "$log" | tail -1)
		[ -n "$summary" ] && break
	done
	if [ -z "$summary" ]; then
		echo "$(basename "$dll"): the runner ended without a summary"
		failed=$((failed + 1))
	else
		total=$(echo "$summary" | sed -E 's/.*Total: ([0-9]+).*/\1/')
		errors=$(echo "$summary" | sed -E 's/.*Errors: ([0-9]+).*/\1/')
		fails=$(echo "$summary" | sed -E 's/.*Failed: ([0-9]+).*/\1/')
		skipped=$(echo "$summary" | sed -E 's/.*Skipped: ([0-9]+).*/\1/')
		passed=$((passed + total - fails - skipped))
		failed=$((failed + fails + errors))
	fi
	rm -f "$log"
done

echo "$passed passed, $failed failed"
[ "$failed" -eq 0 ] && [ "$passed" -gt 0 ]

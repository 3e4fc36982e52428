# Builds and starts the stand-ins the programs run against on Linux (README.md names them):
# stubs/win32 (kernel32, shell32), the serial ports made by socat, and stubs/update-server.
# Sourced by test.sh and run.sh, with ROOT set to the repo's folder.

STANDINS_DIR=${STANDINS_DIR:-${TMPDIR:-/tmp}/commchk-standins}
STANDINS_PORT=${STANDINS_PORT:-18080}
STANDINS_OWNED=""

standins_install() {
	local missing=""
	command -v mono >/dev/null || missing="$missing mono-complete"
	command -v xvfb-run >/dev/null || missing="$missing xvfb xauth"
	command -v socat >/dev/null || missing="$missing socat"
	command -v gcc >/dev/null || missing="$missing gcc"
	if [ -n "$missing" ]; then
		apt-get update -q && DEBIAN_FRONTEND=noninteractive apt-get install -y -q $missing
	fi
}

standins_build() {
	mkdir -p "$ROOT/build/stubs"
	gcc -shared -fPIC -O2 -Wall -o "$ROOT/build/stubs/libkernel32.so" "$ROOT/stubs/win32/kernel32.c" -lpthread &&
	gcc -shared -fPIC -O2 -Wall -o "$ROOT/build/stubs/libshell32.so" "$ROOT/stubs/win32/shell32.c"
}

# Ports and site already started by another run.sh are shared, so two programs can talk
# over COM2 and COM3; only what this script started is stopped.
standins_start() {
	local i
	mkdir -p "$STANDINS_DIR"
	if [ ! -e "$STANDINS_DIR/COM1" ]; then
		# COM1 is a loopback plug; COM2 and COM3 are the two ends of a null-modem cable.
		socat PTY,link="$STANDINS_DIR/COM1",raw,echo=0 PIPE &
		STANDINS_OWNED="$STANDINS_OWNED $!"
		socat PTY,link="$STANDINS_DIR/COM2",raw,echo=0 PTY,link="$STANDINS_DIR/COM3",raw,echo=0 &
		STANDINS_OWNED="$STANDINS_OWNED $!"
		for i in $(seq 50); do
			[ -e "$STANDINS_DIR/COM1" ] && [ -e "$STANDINS_DIR/COM2" ] && [ -e "$STANDINS_DIR/COM3" ] && break
			sleep 0.1
		done
	fi
	if ! (exec 3<>"/dev/tcp/127.0.0.1/$STANDINS_PORT") 2>/dev/null; then
		# The site is served from a copy, so tests may change what it answers.
		rm -rf "$STANDINS_DIR/site"
		cp -r "$ROOT/stubs/update-server" "$STANDINS_DIR/site"
		python3 "$ROOT/stubs/update-server/server.py" "$STANDINS_PORT" "$STANDINS_DIR/site" 2>/dev/null &
		STANDINS_OWNED="$STANDINS_OWNED $!"
		for i in $(seq 50); do
			(exec 3<>"/dev/tcp/127.0.0.1/$STANDINS_PORT") 2>/dev/null && break
			sleep 0.1
		done
	fi
	export COMMCHK_PORT_DIR="$STANDINS_DIR" COMMCHK_SITE_DIR="$STANDINS_DIR/site"
	export http_proxy="http://127.0.0.1:$STANDINS_PORT" no_proxy="" MONO_IOMAP=all
	export LD_LIBRARY_PATH="$ROOT/build/stubs${LD_LIBRARY_PATH:+:$LD_LIBRARY_PATH}"
}

standins_stop() {
	[ -n "$STANDINS_OWNED" ] && kill $STANDINS_OWNED 2>/dev/null
	STANDINS_OWNED=""
}

# Runs mono with the kernel32 stand-in preloaded (only mono: other tools keep their own).
standins_mono() {
	LD_PRELOAD="$ROOT/build/stubs/libkernel32.so" mono "$@"
}

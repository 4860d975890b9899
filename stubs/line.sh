#!/usr/bin/env bash
# Stand-in for the RS-485 line between the simulator and a DCON master: socat's pty pair, one end
# linked as /dev/ttyS10 for the simulator, the other as /dev/ttyS11 for the master
# (stubs/dcon_master.py). Builds stubs/ptymodem.so, brings the line up if it is not up, then runs
# the given command with the library preloaded, under xvfb-run where there is no screen.
set -e
here=$(cd "$(dirname "$0")" && pwd)
[ "$here/ptymodem.so" -nt "$here/ptymodem.c" ] || gcc -shared -fPIC -O2 -o "$here/ptymodem.so" "$here/ptymodem.c" -ldl
if [ ! -e /dev/ttyS10 ] || ! pgrep -f 'link=/dev/ttyS10' >/dev/null; then
    rm -f /dev/ttyS10 /dev/ttyS11
    setsid socat pty,raw,echo=0,link=/dev/ttyS10 pty,raw,echo=0,link=/dev/ttyS11 </dev/null >/dev/null 2>&1 &
    for _ in $(seq 50); do [ -e /dev/ttyS10 ] && [ -e /dev/ttyS11 ] && break; sleep 0.1; done
fi
export LD_PRELOAD="$here/ptymodem.so${LD_PRELOAD:+:$LD_PRELOAD}"
if [ -z "$DISPLAY" ]; then exec xvfb-run -a "$@"; else exec "$@"; fi

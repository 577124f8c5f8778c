#!/bin/bash
# Starts the converter's stand-in (stubs/Converter.vb: a stand-in for the device, not the
# converter) behind /dev/ttyUSB0, and runs TSConfig or its tests as they run here.
#   bash stubs/converter.sh start [ID] [VERSION]  (re)starts socat's linked pseudo-terminal pair,
#        /dev/ttyUSB0 and $dir/converter, and the stand-in on the latter (ID in hex, default 57)
#   bash stubs/converter.sh stop [all]  stops the stand-in (with all, socat too: /dev/ttyUSB0 goes)
#        and returns once they have ended
#   bash stubs/converter.sh run COMMAND...  runs COMMAND in a private mount namespace where the
#        machine's own console port /dev/ttyS0 is hidden, under Xvfb where no display is set, with
#        the Mono config in which SerialPort opens a pseudo-terminal, the stand-in started
#        ($CONVERTER_ID and $CONVERTER_VERSION give its ID and version) and stopped afterwards.
# Build the stand-in first: dotnet build stubs -c Release
set -u
here=$(cd "$(dirname "$0")" && pwd)
dir=${TMPDIR:-/tmp}/tsconfig-converter
case "${1:-}" in
start)
    bash "$here/converter.sh" stop all
    mkdir -p "$dir"
    rm -f "$dir/converter.log"
    socat pty,raw,echo=0,link=/dev/ttyUSB0 pty,raw,echo=0,link="$dir/converter" < /dev/null > "$dir/socat.log" 2>&1 &
    echo $! > "$dir/socat.pid"
    for i in $(seq 100); do [ -e "$dir/converter" ] && [ -e /dev/ttyUSB0 ] && break; sleep 0.1; done
    mono "$here/bin/Release/net48/Converter.exe" "$dir/converter" "${2:-57}" "${3:-ts42v10}" < /dev/null > "$dir/converter.log" 2>&1 &
    echo $! > "$dir/converter.pid"
    for i in $(seq 100); do grep -q ready "$dir/converter.log" 2> /dev/null && exit 0; sleep 0.1; done
    echo "the stand-in did not start: $(cat "$dir/converter.log")" >&2
    exit 1
    ;;
stop)
    for p in converter ${2:+socat}; do
        pid=$(cat "$dir/$p.pid" 2> /dev/null) || continue
        kill "$pid" 2> /dev/null
        # waits until it has ended (a zombie has ended), so that an old socat removes no new links
        for i in $(seq 100); do case "$(sed 's/.*) //' "/proc/$pid/stat" 2> /dev/null | cut -c1)" in ""|Z) break ;; esac; sleep 0.1; done
        rm -f "$dir/$p.pid"
    done
    true
    ;;
run)
    shift
    if [ -z "${TSCONFIG_TTYS0_HIDDEN:-}" ]; then
        export TSCONFIG_TTYS0_HIDDEN=1
        exec unshare -m sh -c '[ ! -e /dev/ttyS0 ] || mount --bind /dev/null /dev/ttyS0 || exit 1; exec bash "$0" run "$@"' "$here/converter.sh" "$@"
    fi
    if [ -z "${DISPLAY:-}" ]; then
        exec xvfb-run -a -s "-screen 0 1024x768x24" bash "$here/converter.sh" run "$@"
    fi
    mkdir -p "$dir"
    sed 's#<dllmap dll="MonoPosixHelper" target="\([^"]*\)" os="!windows" />#<dllmap dll="MonoPosixHelper" target="\1" os="!windows"><dllentry dll="libMonoPosixHelper.so" name="set_signal" target="isatty"/></dllmap>#' /etc/mono/config > "$dir/mono-config"
    export MONO_CONFIG="$dir/mono-config"
    export TSCONFIG_CONVERTER="$here/converter.sh"
    bash "$here/converter.sh" start "${CONVERTER_ID:-57}" "${CONVERTER_VERSION:-ts42v10}" || exit 1
    "$@"
    rc=$?
    bash "$here/converter.sh" stop all
    exit $rc
    ;;
*)
    echo "usage: bash stubs/converter.sh start [ID] [VERSION] | stop [all] | run COMMAND..." >&2
    exit 2
    ;;
esac

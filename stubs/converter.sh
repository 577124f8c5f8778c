#!/bin/bash
# Runs a command as TSConfig runs here: in a private mount namespace where the machine's own
# console port /dev/ttyS0 is hidden, and under Xvfb where no display is set.
#   bash stubs/converter.sh run COMMAND...
set -u
here=$(cd "$(dirname "$0")" && pwd)
case "${1:-}" in
run)
    shift
    if [ -z "${TSCONFIG_TTYS0_HIDDEN:-}" ]; then
        export TSCONFIG_TTYS0_HIDDEN=1
        exec unshare -m sh -c '[ ! -e /dev/ttyS0 ] || mount --bind /dev/null /dev/ttyS0 || exit 1; exec bash "$0" run "$@"' "$here/converter.sh" "$@"
    fi
    if [ -z "${DISPLAY:-}" ]; then
        exec xvfb-run -a -s "-screen 0 1024x768x24" bash "$here/converter.sh" run "$@"
    fi
    "$@"
    ;;
*)
    echo "usage: bash stubs/converter.sh run COMMAND..." >&2
    exit 2
    ;;
esac

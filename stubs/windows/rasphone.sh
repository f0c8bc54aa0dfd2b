#!/bin/bash
# Stand-in for rasphone.exe, installed as /rasphone.exe where Mono starts the program's
# "\rasphone.exe". "-h entry" hangs that dial-up connection up: the winapi stand-in keeps the
# dialled entry in %SystemRoot%\system32\ras\connected.
set -u
[ "${1:-}" = "-h" ] && [ $# -ge 2 ] || { echo "rasphone: only -h entry is supported" >&2; exit 1; }
state="${SystemRoot:-.}/system32/ras/connected"
[ -f "$state" ] && [ "$(cat "$state")" = "$2" ] && rm -f "$state"
exit 0

#!/bin/bash
# Stand-in for route.exe, installed as /route.exe where Mono starts the program's "\route.exe".
# It keeps the host routes that MiviVio adds in %SystemRoot%\system32\routes.added, which the cmd
# stand-in's route print lists beside this machine's routes; the machine's own table is not changed.
#   route ADD dest MASK mask gateway METRIC n      route DELETE dest
set -u
added="${SystemRoot:-.}/system32/routes.added"
case "${1^^}" in
  ADD)
    [ $# -ge 7 ] && [ "${3^^}" = "MASK" ] && [ "${6^^}" = "METRIC" ] || { echo "route: bad ADD" >&2; exit 1; }
    addr=$(ip -4 route get "$5" 2>/dev/null | sed -n 's/.* src \([0-9.]*\).*/\1/p')
    [ -n "$addr" ] || { echo "route: gateway $5 is not reachable" >&2; exit 1; }
    echo "$2 $4 $5 $addr $7" >> "$added" ;;
  DELETE)
    [ $# -ge 2 ] || { echo "route: bad DELETE" >&2; exit 1; }
    [ -f "$added" ] && { grep -v "^$2 " "$added" > "$added.$$"; mv -f "$added.$$" "$added"; } ;;
  *) echo "route: only ADD and DELETE are supported" >&2; exit 1 ;;
esac
exit 0

#!/bin/bash
# Stand-in for cmd.exe (COMSPEC points here). It runs only what MiviVio asks of it:
#   /c route print > "file"
# writing this machine's IPv4 routes, read from its routing table (/proc/net/route), and the host
# routes that the route.exe stand-in added (%SystemRoot%\system32\routes.added), in route
# print's columns with Windows line ends. A "\" in the file name is a folder separator. The file
# appears whole (written aside, then renamed), since MiviVio reads it as soon as it exists.
set -u
[ "${1:-}" = "/c" ] && [ "${2:-}" = "route" ] && [ "${3:-}" = "print" ] && [ "${4:-}" = ">" ] && [ -n "${5:-}" ] || {
  echo "cmd stand-in: only /c route print > file is supported" >&2; exit 1; }
out=${5//\\//}

dotted() { # little-endian hex from /proc/net/route to a.b.c.d
  local h=$1; printf '%d.%d.%d.%d' 0x${h:6:2} 0x${h:4:2} 0x${h:2:2} 0x${h:0:2}
}
address() { # first IPv4 address of an interface
  ip -4 -o addr show dev "$1" 2>/dev/null | awk '{ sub(/\/.*/, "", $4); print $4; exit }'
}

{
  printf '===========================================================================\r\n'
  printf 'IPv4 Route Table\r\n'
  printf '===========================================================================\r\n'
  printf 'Active Routes:\r\n'
  printf '%s\r\n' 'Network Destination        Netmask          Gateway       Interface  Metric'
  tail -n +2 /proc/net/route | while read -r iface dest gw flags refcnt use metric mask rest; do
    printf '%17s %16s %16s %15s %6d\r\n' "$(dotted "$dest")" "$(dotted "$mask")" "$(dotted "$gw")" "$(address "$iface")" "$metric"
  done
  added="${SystemRoot:-.}/system32/routes.added"
  [ -f "$added" ] && while read -r dest mask gw addr metric; do
    printf '%17s %16s %16s %15s %6d\r\n' "$dest" "$mask" "$gw" "$addr" "$metric"
  done < "$added"
  printf '===========================================================================\r\n'
} > "$out.part" && mv -f "$out.part" "$out"

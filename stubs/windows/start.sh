#!/bin/bash
# Starts MiviVio under Mono as Windows would: %SystemRoot% is ~/.mivivio/Windows (it keeps the
# trial file system32\regme.ini and the RAS phone book system32\ras\rasphone.pbk), COMSPEC is the
# cmd.exe stand-in, route.exe and rasphone.exe stand-ins sit where Mono starts "\route.exe" and
# "\rasphone.exe", and the registry keys that Windows always has exist. Without a display it
# runs under Xvfb.
set -eu
here=$(cd "$(dirname "$0")" && pwd)
export SystemRoot="$HOME/.mivivio/Windows" COMSPEC="$here/cmd.sh" MONO_IOMAP=all
mkdir -p "$SystemRoot/system32/ras" "${MONO_REGISTRY_PATH:-/etc/mono/registry}/LocalMachine/software" \
  "$HOME/.mono/registry/CurrentUser/software/microsoft/windows/currentversion/run"
touch "$SystemRoot/system32/ras/rasphone.pbk"
install -m 755 "$here/route.sh" /route.exe
install -m 755 "$here/rasphone.sh" /rasphone.exe
exe="$here/../../src/bin/Debug/net48/MiviVio.exe"
if [ -n "${DISPLAY:-}" ]; then exec mono "$exe"; else exec xvfb-run -a -s "-screen 0 1280x1024x24" mono "$exe"; fi

#!/bin/bash
# Builds MiviVio, its stand-ins and its tests, then runs the tests under Mono and Xvfb.
set -eu
cd "$(dirname "$0")/.."
install -m 755 stubs/windows/route.sh /route.exe
install -m 755 stubs/windows/rasphone.sh /rasphone.exe
# The license test prints to a print-to-file printer (cups-pdf): Mono prints only where CUPS has one.
pgrep -x cupsd > /dev/null || cupsd
for _ in $(seq 40); do lpstat -r > /dev/null 2>&1 && break; sleep 0.25; done
lpstat -v PDF > /dev/null 2>&1 || lpadmin -p PDF -v cups-pdf:/ -E -m lsb/usr/cups-pdf/CUPS-PDF_opt.ppd
dotnet build tests/MiviVio.Tests/MiviVio.Tests.vbproj
cd tests/MiviVio.Tests/bin/Debug/net48
rm -f LogError.txt routePrint.txt
HOME=$(mktemp -d) MONO_IOMAP=all timeout 1800 xvfb-run -a -s "-screen 0 1280x1024x24" mono xunit.console.exe MiviVio.Tests.dll -noappdomain -parallel none

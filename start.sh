#!/bin/bash
# Starts one of the programs as a user does: ./start.sh manager | logon [/HIDE] [--directory]
# --directory starts the directory stand-in (stubs/ad) and uses its Settings.xml.
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
program=$1; shift
[ -f "$here/bin/Printermanager.exe" ] || for p in UserPrinterManager/src/UserPrinterManager.vbproj PrinterConnectionManager/src/PrinterConnectionManager.vbproj; do dotnet build "$here/$p" -nologo -v q; done
args=()
for a in "$@"; do
  if [ "$a" = --directory ]; then "$here/stubs/ad/start.sh"; cp "$here/stubs/ad/Settings.xml" "$here/bin/Settings.xml"; else args+=("$a"); fi
done
export DISPLAY=${DISPLAY:-:99}
pgrep -x Xvfb > /dev/null || { Xvfb "$DISPLAY" -screen 0 1280x1024x24 > /dev/null 2>&1 & sleep 2; }
export MONO_IOMAP=all MONO_PATH="$here/bin"
cd /
case $program in
  manager) exec mono "$here/bin/Printer Connection Manager.exe" "${args[@]}" ;;
  logon) exec mono "$here/bin/Printermanager.exe" "${args[@]}" ;;
esac

#!/usr/bin/env bash
# Builds everything, starts the stand-in Core server and the stand-in RFID reader, points the
# station's settings at this machine, then runs the station program (under Xvfb on :99 when there
# is no display). The stand-ins stop when the program ends.
set -euo pipefail
cd "$(dirname "$0")"
for p in stubs/CoreServer/CoreServer.vbproj stubs/Reader/Reader.vbproj 002_RenroVo/src/App.vbproj; do
  dotnet build -nologo -v q "$p"
done
export MONO_IOMAP=all
trap 'kill $(jobs -p) 2>/dev/null || true' EXIT

# AppSettings.xml lives in CommonApplicationData/Company/Product, /usr/share under Mono.
settings="/usr/share/RenleTro/RenroVo Order Check/AppSettings.xml"
mkdir -p "$(dirname "$settings")"
if [ ! -f "$settings" ]; then
  printf '<?xml version="1.0" encoding="utf-8"?>\n<AppConfig>\n</AppConfig>\n' > "$settings"
fi
if grep -q "<ReaderIPAdrs>" "$settings"; then
  sed -i 's#<ReaderIPAdrs>[^<]*</ReaderIPAdrs>#<ReaderIPAdrs>127.0.0.1</ReaderIPAdrs>#' "$settings"
else
  sed -i 's#</AppConfig>#  <ReaderIPAdrs>127.0.0.1</ReaderIPAdrs>\n</AppConfig>#' "$settings"
fi

# The Core stand-in prints each call on this console; the reader's log goes to reader.log.
(cd stubs/CoreServer/bin/Debug/net48 && exec mono CoreServer.exe CoreData.xml) &
(cd stubs/Reader/bin/Debug/net48 && exec mono Reader.exe) < /dev/null > reader.log 2>&1 &
sleep 2

if [ -z "${DISPLAY:-}" ]; then
  Xvfb :99 -screen 0 1920x1080x24 > /dev/null 2>&1 &
  export DISPLAY=:99
  for _ in $(seq 50); do [ -e /tmp/.X11-unix/X99 ] && break; sleep 0.2; done
  echo "No display: the station runs on Xvfb display :99 (screenshot: DISPLAY=:99 import -window root shot.png)"
fi
cd 002_RenroVo/src/bin/Debug/net48 && mono RenroVo.exe

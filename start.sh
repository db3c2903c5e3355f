#!/usr/bin/env bash
# Starts DMS Updater under Mono with the stand-ins of stubs/, in the folder run/.
# Usage: ./start.sh [DEVICES_FILE] [--without-ftd2xx]
# The devices file (stubs/devices.txt unless given) is copied to run/devices.txt at every start,
# so the meters start from power-on; an updated meter saves its memory there as SERIAL.bin.
# --without-ftd2xx leaves the stand-in library away from where the program looks for it.
set -euo pipefail
cd "$(dirname "$0")"
devices=stubs/devices.txt
library=yes
for argument in "$@"; do
    case "$argument" in
        --without-ftd2xx) library=no ;;
        *) devices=$argument ;;
    esac
done
./build.sh
mkdir -p run
cp "$devices" run/devices.txt
# Under Mono the program looks for the library as "\FTD2XX.DLL" in the current folder.
rm -f 'run/\FTD2XX.DLL'
if [ "$library" = yes ]; then ln -s ../stubs/ftd2xx/bin/FTD2XX.DLL 'run/\FTD2XX.DLL'; fi
export DMS_DEVICES="$PWD/run/devices.txt"
export LD_LIBRARY_PATH="$PWD/stubs/ftd2xx/bin"
export MONO_PATH="$PWD/stubs/System.Management/bin"
program="$PWD/src/bin/Debug/net48/DMSupdate.exe"
cd run
if [ -n "${DISPLAY:-}" ]; then
    exec mono "$program"
else
    exec xvfb-run -a -s "-screen 0 800x600x24" mono "$program"
fi

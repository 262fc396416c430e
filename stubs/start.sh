#!/bin/bash
# Starts the stand-in servers on the data folder stubs/data (or the one given), then the program under
# Mono (under Xvfb when there is no display). Run as root.
set -e
cd "$(dirname "$0")/.."
bash stubs/setup.sh "${1:-stubs/data}"
dotnet build -nologo -v q src/METADATA.vbproj
export MONO_IOMAP=all LANG=en_GB.UTF-8
export META_DATA_WEBDB="${META_DATA_WEBDB:-$PWD/stubs/data/webdb.dat}"
export META_DATA_SYSDIR="${META_DATA_SYSDIR:-$PWD/src/bin/Debug/net48}"
if [ -n "$DISPLAY" ]; then exec mono src/bin/Debug/net48/META-DATA.exe; fi
exec xvfb-run -a mono src/bin/Debug/net48/META-DATA.exe

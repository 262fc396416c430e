#!/bin/bash
# Starts the stand-in servers on the data folder stubs/data (or the one given), then the program under
# Mono (under Xvfb when there is no display). Run as root. On first use it sets up what an installation
# holds: a Meta-Data folder at $META_DATA_FOLDER (default /tmp/Meta-Data: empty MetaStock folders, and
# the date file holding xxxxx, which the program reads as 19-Sep-2008), and the registry's data folder
# (ApplicationPath, and LastPath as the folder choice saves it) and program version.
set -e
cd "$(dirname "$0")/.."
bash stubs/setup.sh "${1:-stubs/data}"
dotnet build -nologo -v q src/METADATA.vbproj
export MONO_IOMAP=all LANG=en_GB.UTF-8
FOLDER="${META_DATA_FOLDER:-/tmp/Meta-Data}"
if [ ! -d "$FOLDER/NSE" ]; then
  for f in A-Z/0-9 A-Z/ABC A-Z/DEF A-Z/GHI A-Z/JKL A-Z/MNO A-Z/PQR A-Z/STU A-Z/VWX A-Z/YZ NIFTY INDICES; do
    mkdir -p "$FOLDER/NSE/$f"
    head -c 53 /dev/zero > "$FOLDER/NSE/$f/MASTER"
    head -c 192 /dev/zero > "$FOLDER/NSE/$f/EMASTER"
  done
  echo xxxxx > "$FOLDER/Meta-Data® - © ELDELIN Solutions Private Limited"
fi
REG="${MONO_REGISTRY_PATH:-/etc/mono/registry}/LocalMachine/software/eldelin solutions/meta-data"
if [ ! -f "$REG/values.xml" ]; then
  mkdir -p "$REG"
  printf '<values>\n<value name="ApplicationPath"\ntype="string">%s</value>\n<value name="LastPath"\ntype="string">%s</value>\n<value name="PROGVersion"\ntype="string">1.0.0</value>\n</values>\n' "$FOLDER" "$FOLDER" > "$REG/values.xml"
fi
export META_DATA_WEBDB="${META_DATA_WEBDB:-$PWD/stubs/data/webdb.dat}"
export META_DATA_SYSDIR="${META_DATA_SYSDIR:-$PWD/src/bin/Debug/net48}"
if [ -n "$DISPLAY" ]; then exec mono src/bin/Debug/net48/META-DATA.exe; fi
exec xvfb-run -a mono src/bin/Debug/net48/META-DATA.exe

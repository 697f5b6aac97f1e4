#!/usr/bin/env bash
# Builds everything, lays out the host stand-in's folder (ActHost.exe, the Word stand-in beside it,
# WordConnect and what it loads in PlugIns/) and starts the host on a database file, by default
# the sample. Usage: ./start-host.sh [database.xml]
set -eu
cd "$(dirname "$0")"
dotnet build All.sln -nologo -v q
host=stubs/ActHost/bin/Debug/net48
mkdir -p "$host/PlugIns"
cp stubs/Word/bin/Debug/net48/WordStandIn.dll "$host/"
# The plug-in goes to PlugIns/; the assemblies it loads lie in the host's folder, where .NET finds them.
cp 002_WordConnect/src/bin/Debug/net48/{WordConnect.dll,WordConnect.dll.config,libkernel32stub.so} "$host/PlugIns/"
cp 002_WordConnect/src/bin/Debug/net48/{Janus,PureComponents.TreeView,System.*}.dll "$host/"
db=$(realpath "${1:-$host/sample/Sample.xml}")
cd "$host"
TEMP=${TEMP:-/tmp} MONO_IOMAP=all exec mono ActHost.exe "$db"

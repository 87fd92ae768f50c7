#!/usr/bin/env bash
# Builds Terra and the Task Scheduler stand-in into out/, copies the sample settings and the
# recorder's files into a fresh folder that stands for %windir%, and starts Terra there with the
# request given, or with a sample request.
set -e
cd "$(dirname "$0")"
dotnet build src -o out -v q -nologo
dotnet build stubs/TaskScheduler -o out -v q -nologo
windir=$(mktemp -d)
cp src/terraHCHT.conf stubs/Recorder/*.xml "$windir"
mkdir -p "$windir/System32/Tasks/TerraTec"
[ $# -gt 0 ] || set -- Tatort Das_Erste_ARD tatort 1800 20 15 22 12 2026 4711 anna
run=; [ -n "$DISPLAY" ] || run="xvfb-run -a"
cd "$windir"
echo "windir: $windir"
windir=$windir MONO_IOMAP=all LANG=de_DE.UTF-8 TZ=${TZ:-Europe/Berlin} $run mono "$OLDPWD/out/Terra.exe" "$@"

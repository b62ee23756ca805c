#!/usr/bin/env bash
# Lays out a game folder outside git for one launcher and starts the launcher there, as its users do:
#   ./start-launcher.sh 001    the stand-in from stubs/ as game.exe
#   ./start-launcher.sh 002    the stand-in from stubs/ as moto.exe
# The folder is $GAME_DIR, by default /tmp/launcher-001 or /tmp/launcher-002; the stand-in writes
# stand-in.log there. Needs mono and a display in DISPLAY.
set -eu
root=$(cd "$(dirname "$0")" && pwd)
case "${1:-}" in
  001) project=001_MotoRacer/src/MotoRacer.vbproj; launcher=MotoRacer.exe; game=game.exe ;;
  002) project=002_MotoRacer2/src/MotoRacer2.vbproj; launcher=MotoRacer2.exe; game=moto.exe ;;
  *) echo "usage: $0 001|002" >&2; exit 2 ;;
esac
dir=${GAME_DIR:-/tmp/launcher-$1}
dotnet build -nologo -v q "$root/$project" -o "$dir"
dotnet build -nologo -v q "$root/stubs/GameStandIn/GameStandIn.vbproj" -o "$dir/stand-in"
cp "$dir/stand-in/GameStandIn.exe" "$dir/$game"
mkdir -p "$dir/data"
cd "$dir"
MONO_IOMAP=all exec mono "$launcher"

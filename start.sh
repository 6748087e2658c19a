#!/usr/bin/env bash
# Starts QUANOMEX on this machine. Lays out a working copy of the stand-in game (stubs/UT2003) in
# .run/, registers it as the game's installer does, and a player for .ogg files, in a registry of
# its own (.run/registry); starts the stand-in update site and points the program's web requests
# at it; then runs QUANOMEX under Mono from its output folder, under Xvfb where there is no display.
set -e
top=$(cd "$(dirname "$0")" && pwd)
run=$top/.run
bin=$top/QUANOMEX/bin/Debug
[ -f "$bin/QUANOMEX.exe" ] || dotnet build "$top/QUANOMEX.sln"
mkdir -p "$run"
[ -d "$run/UT2003" ] || cp -r "$top/stubs/UT2003" "$run/UT2003"
cp "$top/stubs/Recorder/bin/Debug/Recorder.exe" "$run/UT2003/System/UT2003.exe"
cp "$top/stubs/Recorder/bin/Debug/Recorder.exe" "$run/UT2003/System/Setup.exe"
cp "$top/stubs/Recorder/bin/Debug/Recorder.exe" "$run/Player.exe"
# MONO_PATH: Mono takes the folder of "...\DalvaLia.exe" or "...\Unrar.exe" for one level up, so
# the helpers find the assemblies beside them through it.
export MONO_REGISTRY_PATH=$run/registry MONO_IOMAP=all MONO_PATH=$bin
# Mono keeps each key as <hive>/<key path in lower case>/values.xml under MONO_REGISTRY_PATH.
reg() { mkdir -p "$run/registry/$1" && printf '<values>\n<value name="%s"\ntype="string">%s</value>\n</values>\n' "$2" "$3" > "$run/registry/$1/values.xml"; }
reg "LocalMachine/software/unreal technology/installed apps/ut2003" Folder "$run/UT2003"
reg ClassesRoot/.ogg "" OggFile
reg ClassesRoot/oggfile/shell/open/command "" "$run/Player.exe &quot;%1&quot;"
port=${UPDATE_SITE_PORT:-8731}
mono "$top/stubs/UpdateSite/bin/Debug/UpdateSite.exe" "$top/stubs/UpdateSite/site" "$port" > "$run/updatesite.log" 2>&1 &
site=$!
trap 'kill $site 2>/dev/null' EXIT
export http_proxy=http://127.0.0.1:$port
if [ -z "$DISPLAY" ]; then
  Xvfb :99 -screen 0 1280x1024x24 > /dev/null 2>&1 &
  export DISPLAY=:99
fi
cd "$bin" && mono QUANOMEX.exe

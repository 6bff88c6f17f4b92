#!/usr/bin/env bash
# Starts one Univers program the way the suite's launcher does:
#   bash start.sh UV040N75          (any UVnnnN75 program name, with or without .EXE)
# It builds the solution when the program is not built yet, lays a fresh copy of the sample data
# (data/) into the work folder, links the built programs into <work>/exe under the names the code
# starts them by (UVnnnN75.EXE, UniversP.EXE), writes UVGUILNK and univers.ini there, makes sure a
# PDF printer stands in for a real one, and runs the program with mono from the work folder.
# Environment: UNIVERS_WORK = the work folder (default /tmp/univers-work);
#              UNIVERS_KEEP=1 keeps the data already in the work folder instead of a fresh copy.
set -euo pipefail
shopt -s nullglob
repo="$(cd "$(dirname "$0")" && pwd)"
prog="${1:-}"
prog="${prog%.EXE}"; prog="${prog%.exe}"; prog="${prog^^}"
if [[ ! "$prog" =~ ^UV[0-9A-Z]{3}N75$ ]]; then
  echo "usage: bash start.sh UVnnnN75   (e.g. UV040N75)" >&2
  exit 2
fi
work="${UNIVERS_WORK:-/tmp/univers-work}"
exe="$work/exe"

# 1. build when the program is not built
built() { local f=("$repo"/[0-9][0-9][0-9]_"$prog"/src/bin/Debug/net48/"$prog".exe); [ ${#f[@]} -gt 0 ]; }
if ! built; then
  echo "building Univers.slnx ..."
  ( cd "$repo" && flock /tmp/univers-build.lock dotnet build Univers.slnx -nologo -v q ) || true
  built || { echo "$prog is not built (is its part in Univers.slnx?)" >&2; exit 1; }
fi

# 2. the work folder: sample data, the programs, UVGUILNK and univers.ini
if [ "${UNIVERS_KEEP:-0}" != 1 ] || [ ! -f "$work/UVGUILNK" ]; then
  rm -rf "$work"
  mkdir -p "$work"
  cp -r "$repo/data/." "$work/"
fi
rm -rf "$exe"; mkdir -p "$exe"
for bin in "$repo"/[0-9][0-9][0-9]_*/src/bin/Debug/net48 "$repo"/stubs/*/bin/Debug/net48; do
  files=("$bin"/*)
  [ ${#files[@]} -gt 0 ] || continue
  ln -sf "${files[@]}" "$exe/"
  for f in "$bin"/*.exe; do
    name="$(basename "$f" .exe)"
    [ "$name" = UniversP ] && up=UniversP || up="${name^^}"
    ln -sf "$f" "$exe/$up.EXE"
    if [ -f "$f.config" ]; then ln -sf "$f.config" "$exe/$up.EXE.config"; fi
  done
done
cp "$repo/data/SYSTEM.INI" "$exe/SYSTEM.INI"   # the programs read SYSTEM.INI from EXE_PATH
printf '%s\r\n' "VERSION=70" "USER_NAME=SAMPLE TOWN" "USER_EXT=.USR" "EXE_PATH=$exe/" \
  "DATA_PATH=$work\\" "SECURITY=N" "CLT=1" "UVLINKDIR=$work" > "$work/UVGUILNK"
printf '%s\r\n' "DATA_PATH=$work\\" "EXE_PATH=$exe/" "USER_NAME=SAMPLE TOWN" "USER_EXT=.USR" > "$work/univers.ini"

# 3. a PDF printer (cups-pdf) as the default printer; Print jobs then write PDFs into ~/PDF/
bash "$repo/printer.sh"

# 4. run it from the work folder
cd "$work"
export MONO_IOMAP=all
if [ -n "${DISPLAY:-}" ]; then
  exec mono "$exe/$prog.EXE"
else
  exec xvfb-run -a mono "$exe/$prog.EXE"
fi

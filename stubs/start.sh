#!/bin/bash
# Stand-in for the host's part of a start, what the PG5 installation provides on Windows: PG5's
# public folder with PG5Global.ini (AppsDir with the communication library stand-in built by
# build.sh, LibsDir for the buffer description files), the environment Mono needs (with the help
# viewer), and the PG5 entry of BaseSettings when it has none. Then it starts NGTrace2.exe in the
# PG5 program folder, with the arguments given (paths in them must be absolute).
set -e
repo="$(cd "$(dirname "$0")/.." && pwd -P)"
pg5="$repo/stubs/PG5"
apps="$pg5/PG5 V2.1.100"
[ -f "$apps/ScommDll52.dll" ] || { echo "Build first: bash build.sh" >&2; exit 1; }

export PUBLIC="$pg5/Public"
mkdir -p "$PUBLIC/SBC/PG5_21/LocalDir"
printf '[Global]\r\nAppsDir=%s\r\nLibsDir=%s\r\n' "$apps" "$pg5/Libs" > "$PUBLIC/SBC/PG5_21/LocalDir/PG5Global.ini"

base=/usr/share/Belrarex/NGTrace2/BaseSettings.ini
mkdir -p "$(dirname "$base")"
if ! grep -qi '^PG5=' "$base" 2>/dev/null; then
    if grep -qi '^\[StandAlone\]' "$base"; then
        sed -i '/^\[StandAlone\]/I a PG5=21100' "$base"
    else
        printf '[StandAlone]\r\nPG5=21100\r\n' >> "$base"
    fi
fi

export LD_LIBRARY_PATH="$apps" MONO_IOMAP=all MONO_HELP_VIEWER="$repo/stubs/helpviewer.sh"
cd "$apps"
exec mono "$repo/src/bin/Debug/net48/NGTrace2.exe" "$@"

#!/bin/bash
# Stand-in for the host's part of a start, what the PG5 installation provides on Windows: PG5's
# PG5Global.ini (AppsDir is the PG5 program folder with the stand-ins of the communication library
# and of Spm52.exe built by build.sh, LibsDir the folder for buffer description files), written
# where Edit Settings looks for installed PG5 versions (<UserProfile>/SBC, under Mono $HOME) and
# where the program reads PG5 2.1's settings ($PUBLIC/SBC/PG5_21/LocalDir), and the environment
# Mono needs (with the help viewer). Then it starts NGTrace2.exe in the PG5 program folder, with
# the arguments given (paths in them must be absolute).
set -e
repo="$(cd "$(dirname "$0")/.." && pwd -P)"
pg5="$repo/stubs/PG5"
apps="$pg5/PG5 V2.1.100"
[ -f "$apps/ScommDll52.dll" ] || { echo "Build first: bash build.sh" >&2; exit 1; }

export PUBLIC="$HOME"
mkdir -p "$PUBLIC/SBC/PG5_21/LocalDir"
printf '[Global]\r\nAppsDir=%s\r\nLibsDir=%s\r\n' "$apps" "$pg5/Libs" > "$PUBLIC/SBC/PG5_21/LocalDir/PG5Global.ini"

export LD_LIBRARY_PATH="$apps" MONO_IOMAP=all MONO_HELP_VIEWER="$repo/stubs/helpviewer.sh"
cd "$apps"
exec mono "$repo/src/bin/Debug/net48/NGTrace2.exe" "$@"

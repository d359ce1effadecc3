#!/bin/bash
# Stand-in for the Windows help viewer's lookup of a help file named without a folder: a name not
# found from the current directory is taken from NGTrace2's program folder. xchm shows the file.
file="$1"
[ -e "$file" ] || file="$(cd "$(dirname "$0")/../src/bin/Debug/net48" && pwd)/$1"
exec xchm "$file"

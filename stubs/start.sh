#!/bin/bash
# Stand-in for the host's part of a start: what the Windows installation provides for NGTrace2.
# Runs NGTrace2.exe under Mono with the arguments given.
cd "$(dirname "$0")/../src/bin/Debug/net48" || exit 1
export MONO_IOMAP=all
exec mono NGTrace2.exe "$@"

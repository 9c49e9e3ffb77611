#!/bin/bash
# Starts the program ready to use: PostgreSQL up with the schema loaded, the settings written, the
# program run from run/C:/BK35/EXE (the folder C: stands for drive C) under the current display,
# or under Xvfb when there is none.
set -e
ROOT=$(cd "$(dirname "$0")/.." && pwd)
"$ROOT/scripts/db.sh"
"$ROOT/scripts/printer.sh"
"$ROOT/scripts/settings.sh"
dotnet build "$ROOT/src/APSendHQ.vbproj" -nologo -v q
mkdir -p "$ROOT"/run/C:/BK35/{EXE,DAT,LOG}
cp -r "$ROOT"/src/bin/Debug/net48/* "$ROOT/run/C:/BK35/EXE/"
export PATH="$ROOT/stubs:$PATH" MONO_IOMAP=all
cd "$ROOT/run"
if [ -n "$DISPLAY" ]; then exec mono C:/BK35/EXE/APSendHQ.exe; else exec xvfb-run -a mono C:/BK35/EXE/APSendHQ.exe; fi

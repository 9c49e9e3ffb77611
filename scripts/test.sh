#!/bin/bash
# Builds everything and runs all tests: PostgreSQL and a head-office FTP server (port 2121) are
# started for the run, the FTP server stopped after; settings go to a scratch HOME. APSENDHQ_TEST_ID=N
# keeps a run apart from another one (its own databases, FTP port 2121+N).
set -e
ROOT=$(cd "$(dirname "$0")/.." && pwd)
"$ROOT/scripts/db.sh"
"$ROOT/scripts/printer.sh"
dotnet build "$ROOT/tests/APSendHQ.Tests/APSendHQ.Tests.vbproj" -nologo -v q
RUNNER="$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')xunit.runner.console/2.9.3/tools/net472/xunit.console.exe"
WORK=$(mktemp -d /tmp/apsendhq-test.XXXXXX)
export APSENDHQ_TEST_FTP="$WORK/ftp" HOME="$WORK/home" PATH="$ROOT/stubs:$PATH" MONO_IOMAP=all
mkdir -p "$HOME"
"$ROOT/scripts/ftp.sh" $((2121 + ${APSENDHQ_TEST_ID:-0})) "$APSENDHQ_TEST_FTP" >"$WORK/ftp.log" 2>&1 &
FTP_PID=$!
trap 'kill $FTP_PID 2>/dev/null; rm -rf "$WORK"' EXIT
sleep 1
cd "$WORK"
xvfb-run -a mono "$RUNNER" "$ROOT/tests/APSendHQ.Tests/bin/Debug/net48/APSendHQ.Tests.dll" "$@"

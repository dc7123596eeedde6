#!/usr/bin/env bash
# Installs what the build and the tests need (Debian packages), sets up and starts the database
# stand-in, builds both programs and runs all tests under Mono in a virtual X display.
set -euo pipefail
cd "$(dirname "$0")"
PACKAGES="mono-complete xvfb xauth postgresql odbc-postgresql unixodbc poppler-utils"
if ! dpkg -s $PACKAGES >/dev/null 2>&1; then
  apt-get update -q
  DEBIAN_FRONTEND=noninteractive apt-get install -y -q $PACKAGES
fi
bash OBVOTIX/db/setup.sh
dotnet build tests/Tests.vbproj -nologo -v q
export MONO_IOMAP=all
RUNNER=$(ls -d ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472)
status=0; rm -f /tmp/obvotix-tests.xml
timeout 1800 xvfb-run -a -s "-screen 0 1280x1024x24" mono "$RUNNER/xunit.console.exe" tests/bin/Debug/net48/Tests.dll \
  -noappdomain -parallel none -xml /tmp/obvotix-tests.xml "$@" || status=$?
[ -f /tmp/obvotix-tests.xml ] && sed -n 's/.*<assembly .* passed="\([0-9]*\)" failed="\([0-9]*\)" skipped="\([0-9]*\)".*/\1 passed, \2 failed, \3 skipped/p' /tmp/obvotix-tests.xml
exit $status

#!/usr/bin/env bash
# Installs and builds everything, lays out the tests' root folder and runs the tests under Xvfb.
set -eu
cd "$(dirname "$0")/.."
bash scripts/setup.sh /tmp/srs-tests
# The scan uses whichever WebLink runs, else starts the root's own: stop others first, and it
# must not outlive the run.
pkill -f "DorroTo/WebLink.exe" || true
trap 'pkill -f "srs-tests/DorroTo/WebLink.exe" || true' EXIT
MONO_IOMAP=all xvfb-run -a mono "${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" \
  tests/bin/Debug/net48/ScheduledReportsSettings.Tests.dll -noappdomain

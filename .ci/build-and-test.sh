#!/usr/bin/env bash
# Builds the whole solution and runs the tests under Mono and Xvfb; prints "N passed, N failed".
# Expects the machine packages that .ci/run installs.
set -euo pipefail
cd "$(dirname "$0")/.."
export MONO_IOMAP=all
dotnet build BackEnd.slnx -nologo -v:q
runner=$(ls ~/.nuget/packages/xunit.runner.console/*/tools/net48/xunit.console.exe | tail -1)
# The tests (and the stand-ins' registry keys) get a config, desktop and registry of their own, so that the
# user's settings, desktop and Mono registry stay as they were.
own=$(mktemp -d /tmp/backend-tests.XXXXXX)
trap 'rm -rf "$own"' EXIT
export HOME="$own" XDG_CONFIG_HOME="$own/config" XDG_DATA_HOME="$own/data" XDG_DESKTOP_DIR="$own/Desktop" MONO_REGISTRY_PATH="$own/registry"
mkdir -p "$XDG_DESKTOP_DIR" "$XDG_CONFIG_HOME" "$XDG_DATA_HOME"
if [ -f stubs/start-standins.sh ]; then bash stubs/start-standins.sh; fi
if [ -f stubs/standins.env ]; then set -a; . stubs/standins.env; set +a; fi
rm -f bin/test-results.xml
# The forms need a window manager that tells Mono which window is active (Activated events): openbox.
xvfb-run -a -s "-screen 0 1280x1024x24" bash -c 'openbox >/dev/null 2>&1 & sleep 1; mono "$0" bin/BackEnd.Tests.dll -parallel none -noappdomain -xml bin/test-results.xml' "$runner" || true
# The results file decides: the runner without a test AppDomain can still exit non-zero after writing it, when Mono's
# timer thread is aborted at process exit.
python3 - bin/test-results.xml <<'PY'
import os, sys, xml.etree.ElementTree as ET
if not os.path.exists(sys.argv[1]):
    sys.exit(f"no {sys.argv[1]}: the tests did not finish")
a = ET.parse(sys.argv[1]).getroot().find('assembly')
passed, failed = int(a.get('passed')), int(a.get('failed')) + int(a.get('errors', 0))
print(f"{passed} passed, {failed} failed, {a.get('skipped')} skipped")
sys.exit(1 if failed or not passed else 0)
PY

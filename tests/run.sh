#!/usr/bin/env bash
# Builds the program and the tests, starts the download-site stand-in on 127.0.0.1, makes the
# registry stand-in's keys, and runs every test in a scratch folder (the program's C:\ paths are
# plain names there). The tests get a registry and a home folder (CurrentUser keys, Desktop) of
# their own there, so the user's settings and desktop stay as they were. Needs a display: run
# under xvfb-run -a where there is none.
set -e
root=$(cd "$(dirname "$0")/.." && pwd)
dotnet build "$root/tests/SLUpdate.Tests/SLUpdate.Tests.vbproj" -nologo -v q
packages=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')
scratch=$(mktemp -d)
port=${SL_SITE_PORT:-8765}
bash "$root/stubs/download-site.sh" "$scratch/site" "$port" > "$scratch/site.log" 2>&1 &
site=$!
trap 'kill $site 2>/dev/null || true' EXIT
for i in $(seq 50); do curl -sf "http://127.0.0.1:$port/software/SLUpdate.ini" > /dev/null && break; sleep 0.2; done
mkdir -p "$scratch/work" && cd "$scratch/work"
export SL_DOWNLOAD_SITE="http://127.0.0.1:$port/software/"
export HOME="$scratch/home" MONO_REGISTRY_PATH="$scratch/registry"
mkdir -p "$HOME"
bash "$root/stubs/registry-keys.sh"
mono "$packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" \
  "$root/tests/SLUpdate.Tests/bin/Debug/net48/SLUpdate.Tests.dll" -noshadow "$@"

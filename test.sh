#!/usr/bin/env bash
# The test command: installs what a clean Debian machine lacks, builds every project and runs all tests under Mono.
set -uo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all DOTNET_CLI_TELEMETRY_OPTOUT=1 DOTNET_NOLOGO=1

# Debian packages the build and the tests need.
APT_PACKAGES="mono-complete xvfb xauth python3-aiosmtpd unixodbc libsqliteodbc libsqlite3-0 python3-pyftpdlib python3-openssl ssl-cert faketime"
missing=""
for p in $APT_PACKAGES; do dpkg -s "$p" >/dev/null 2>&1 || missing="$missing $p"; done
if [ -n "$missing" ]; then
  apt-get update -qq && DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $missing >/dev/null || exit 1
fi

# Projects in build order (the parts, then the programs, then the tests).
PROJECTS=(
  002_BrareNex/src/BrareNex.csproj
  001_BrareNexLibraries/src/BrareNexLibraries.vbproj
  004_BrareNexDataServices/src/BrareNex.DataServices.csproj
  003_DorteRixControlsBars/src/DorteRix.Controls.Bars.csproj
  007_BrareNex/src/BrareNex.Tasks.csproj
  006_BrareNexSharedControls/src/BrareNexSharedControls.vbproj
  005_BrareNexServerAgent/src/BrareNex.ServerAgent.csproj
  008_PRAgentService/src/PRAgentService.csproj
  examples/DorteRixBarsExample/DorteRixBarsExample.csproj
  examples/SharedControlsExample/SharedControlsExample.vbproj
  stubs/DevComponents/DotNetBar/DevComponents.DotNetBar2.csproj
  stubs/SqlServer/SqlServerStandIn.csproj
)
TESTS=(
  tests/BrareNex.Tests/BrareNex.Tests.csproj
  tests/BrareNexLibraries.Tests/BrareNexLibraries.Tests.vbproj
  tests/BrareNex.DataServices.Tests/BrareNex.DataServices.Tests.csproj
  tests/BrareNex.Tasks.Tests/BrareNex.Tasks.Tests.csproj
  tests/DorteRix.Controls.Bars.Tests/DorteRix.Controls.Bars.Tests.csproj
  tests/BrareNexSharedControls.Tests/BrareNexSharedControls.Tests.vbproj
  tests/BrareNex.ServerAgent.Tests/BrareNex.ServerAgent.Tests.csproj
)

for p in "${PROJECTS[@]}" "${TESTS[@]}"; do
  echo "== build $p"
  dotnet build "$p" -c Release -nologo -v q -clp:ErrorsOnly || exit 1
done

# Windows and controls need an X display: without one, each test assembly gets its own Xvfb.
XRUN=()
[ -z "${DISPLAY:-}" ] && XRUN=(xvfb-run -a -s "-screen 0 1280x1024x24")

RUNNER="$(dotnet nuget locals global-packages -l | sed 's/^[^:]*: *//')/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
total=0; failed=0; rc=0
for p in "${TESTS[@]}"; do
  name="$(basename "${p%.*}")"
  dll="$(dirname "$p")/bin/Release/net48/$name.dll"
  out="$("${XRUN[@]}" mono "$RUNNER" "$dll" -parallel none -noshadow 2>&1)"; r=$?
  echo "$out"
  line="$(echo "$out" | grep -E 'Total: [0-9]+' | tail -1)"
  t=$(echo "$line" | sed -E 's/.*Total: ([0-9]+).*/\1/'); f=$(echo "$line" | sed -E 's/.*Failed: ([0-9]+).*/\1/')
  e=$(echo "$line" | sed -E 's/.*Errors: ([0-9]+).*/\1/')
  total=$((total + ${t:-0})); failed=$((failed + ${f:-0} + ${e:-0}))
  [ -z "$line" ] && failed=$((failed + 1))
  [ $r -ne 0 ] || [ -z "$line" ] && rc=1
done
echo "$((total - failed)) passed, $failed failed"
exit $rc

#!/usr/bin/env bash
# Starts the program against a terminal stand-in on 127.0.0.1 (Debian; installs Mono, Xvfb and libsqlite3 where missing).
# Arguments are passed to the program (e.g. ./start.sh /AUTO). The data folder is PELLERIACOM_DATA if set, else the user's own.
set -euo pipefail
cd "$(dirname "$0")"
command -v mono >/dev/null && command -v xvfb-run >/dev/null || {
  apt-get update && DEBIAN_FRONTEND=noninteractive apt-get install -y mono-complete xvfb xauth libsqlite3-0; }
dotnet build ZENMEFEN.sln -v q -nologo >/dev/null
export MONO_IOMAP=all ZTERM_DISCOVERY_ADDRESS=127.0.0.1
# The customisation key that the program's installation creates (HKLM\Software\PELLERIA-COM, Mono's registry).
csharp -e 'Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\\PELLERIA-COM").Dispose();' >/dev/null
mono stubs/ZTermStub/bin/Debug/net48/ZTermStub.exe stubs/ZTermStub/terminal1.txt -a 127.0.0.1 -q </dev/null & stubs=$!
# The update-check and device-info services, at the address of the program's config file.
(cd stubs/SoapStandIn && exec mono bin/Debug/net48/SoapStandIn.exe 8086 </dev/null >/dev/null) & stubs="$stubs $!"
trap 'kill $stubs 2>/dev/null' EXIT
sleep 2
run=(); [ -n "${DISPLAY:-}" ] || run=(xvfb-run -a)
"${run[@]}" mono ZENMEFEN.PELLERIACom/src/bin/Debug/net48/PELLERIACom.exe "$@"

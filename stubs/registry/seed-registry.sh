#!/bin/sh
# Stand-in for the product's installer: writes into Mono's file-backed registry the keys that the
# Windows installer would write (the install folder under both the plain and the Wow6432Node view).
# Usage: stubs/registry/seed-registry.sh <install folder>
set -e
dir=$(cd "${1:?install folder}" && pwd)
if [ "$(id -u)" = 0 ]; then root=/etc/mono/registry/LocalMachine; else root=$HOME/.mono/registry/LocalMachine; fi
for key in software/lorvivex/digiidentidad software/wow6432node/lorvivex/digiidentidad; do
  mkdir -p "$root/$key"
  printf '<values>\n<value name="PATH"\ntype="string">%s</value>\n</values>\n' "$dir" > "$root/$key/values.xml"
done
# The ScanSnap manager's installer: the vendor's PFU key and the manager program (stand-in), which 018 starts when it is not running.
manager=$(cd "$(dirname "$0")/.." && pwd)/ScanSnapManager/bin/Debug/net48/ScanSnapManager.exe
for key in "software/pfu/scansnap manager" "software/wow6432node/pfu/scansnap manager"; do
  mkdir -p "$root/$key"
  printf '<values>\n<value name=""\ntype="string">%s</value>\n</values>\n' "$manager" > "$root/$key/values.xml"
done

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

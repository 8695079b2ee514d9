#!/bin/sh
# Stand-in for the installed analysis program (the host) that the libraries go into: it makes
# an install folder with one folder for each library's Cartella and one library already there,
# and, when MONO_REGISTRY_PATH is set, registers that folder the way Mono keeps its registry:
# LocalMachine\SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\<key>\values.xml, with
# DisplayName the name the program looks for (the constant TreMuri) and InstallLocation.
# Usage: install-host.sh FOLDER [CARTELLA...]   (no CARTELLA: Materiali Solai Rinforzi)
set -e
[ $# -ge 1 ] || { echo "usage: $0 FOLDER [CARTELLA...]" >&2; exit 2; }
root=$(mkdir -p "$1" && cd "$1" && pwd)
shift
[ $# -ge 1 ] || set -- Materiali Solai Rinforzi
for cartella in "$@"; do mkdir -p "$root/$cartella"; done
# An older copy of one library, so that both "Aggiungi" and "Aggiorna" show.
if [ -d "$root/Materiali" ]; then
  printf '<?xml version="1.0" encoding="utf-8"?>\n<Libreria Nome="LibMurature" Versione="1" />\n' > "$root/Materiali/LibMurature.xml"
fi
if [ -n "$MONO_REGISTRY_PATH" ]; then
  src=$(dirname "$0")/../src/ModCommonSharedMethods.vb
  name=$(sed -n 's/.*Const TreMuri As String = "\(.*\)".*/\1/p' "$src")
  key="$MONO_REGISTRY_PATH/LocalMachine/software/microsoft/windows/currentversion/uninstall/host-standin"
  mkdir -p "$key"
  cat > "$key/values.xml" <<XML
<values>
<value name="DisplayName"
type="string">$name</value>
<value name="InstallLocation"
type="string">$root</value>
</values>
XML
fi
echo "$root"

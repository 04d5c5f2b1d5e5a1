#!/usr/bin/env bash
# Stand-in for the product's installer: writes into Mono's file-based registry the values the
# program reads. HKLM lives under $MONO_REGISTRY_PATH (Mono's default: /etc/mono/registry),
# HKCU under $HOME/.mono/registry.
# Usage: set-registry.sh CLIENT_FOLDER SERVER_FOLDER [MY_DOCUMENTS]
set -eu
[ $# -ge 2 ] || { echo "usage: $0 CLIENT_FOLDER SERVER_FOLDER [MY_DOCUMENTS]" >&2; exit 2; }
client=$(cd "$1" && pwd)/
server=$(cd "$2" && pwd)
mydocs=${3:-$HOME}
machine=${MONO_REGISTRY_PATH:-/etc/mono/registry}/LocalMachine
user=$HOME/.mono/registry/CurrentUser
kbkey="software/honeywell/pst/knowledge builder"

# write_values FOLDER NAME VALUE [NAME VALUE ...]
write_values() {
  local dir=$1; shift
  mkdir -p "$dir"
  { echo "<values>"
    while [ $# -ge 2 ]; do
      printf '<value name="%s"\ntype="string">%s</value>\n' "$1" "$2"; shift 2
    done
    echo "</values>"; } > "$dir/values.xml"
}

write_values "$machine/$kbkey" Client "$client" UNC "$(dirname "$server")/" Server "$(basename "$server")"
write_values "$user/$kbkey" "User Server" "False" UNC "$(dirname "$server")/" Server "$(basename "$server")"
write_values "$user/software/microsoft/windows/currentversion/explorer/shell folders" Personal "$mydocs"
echo "registry: Client=$client Server=$server MyDocuments=$mydocs"

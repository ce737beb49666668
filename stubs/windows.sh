#!/usr/bin/env bash
# Stand-in for what Windows provides: the Windows folder with its System32, the shell folders and
# their registry values, the RunOnce and Services keys, and the variables windir, SystemDrive and
# TEMP. Usage: stubs/windows.sh DRIVE COMMAND [ARGS...], where the folder DRIVE serves as the
# Windows drive. It sets MONO_IOMAP=all and runs COMMAND.
set -e

# Mono keeps each registry key as a lower-cased folder with its values in values.xml.
machine="${MONO_REGISTRY_PATH:-/etc/mono/registry}/LocalMachine"
user="$HOME/.mono/registry/CurrentUser"
regkey() {   # regkey ROOT KEY [NAME=VALUE ...]; the folders named in Shell Folders are made too
  local dir="$1/$(echo "$2" | tr 'A-Z\\' 'a-z/')" key="$2"; shift 2
  mkdir -p "$dir"
  [ $# -gt 0 ] || return 0
  { echo "<values>"
    for pair in "$@"; do
      [[ $key != *Folders ]] || mkdir -p "${pair#*=}"
      echo "<value name=\"${pair%%=*}\" type=\"string\">${pair#*=}</value>"
    done
    echo "</values>"; } > "$dir/values.xml"
}
[ "${BASH_SOURCE[0]}" = "$0" ] || return 0   # sourced by stubs/act.sh for regkey

[ $# -ge 2 ] || { echo "usage: $0 DRIVE COMMAND [ARGS...]" >&2; exit 2; }
drive=$(mkdir -p "$1" && cd "$1" && pwd)
shift

windir="$drive/Windows"
mkdir -p "$windir/System32" "$drive/Temp"
shell='Software\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders'
common="$drive/ProgramData/Microsoft/Windows/Start Menu/Programs"
roaming="$drive/Users/${USER:-user}/AppData/Roaming"
regkey "$machine" "$shell" "Common Desktop=$drive/Users/Public/Desktop" "Common Programs=$common" \
  "Common Startup=$common/Startup" "Common Documents=$drive/Users/Public/Documents"
regkey "$user" "$shell" "Desktop=$drive/Users/${USER:-user}/Desktop" "AppData=$roaming" \
  "Programs=$roaming/Microsoft/Windows/Start Menu/Programs" "Startup=$roaming/Microsoft/Windows/Start Menu/Programs/Startup"
regkey "$machine" 'Software\Microsoft\Windows\CurrentVersion\RunOnce'
regkey "$machine" 'SYSTEM\CurrentControlSet\Services'

export windir SystemDrive="$drive" TEMP="$drive/Temp" MONO_IOMAP=all
exec "$@"

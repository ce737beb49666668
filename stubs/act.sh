#!/usr/bin/env bash
# Stand-in for an installed copy of ACT!, the program that BruteForceUninstaller removes, which
# can't be had here. Usage: stubs/act.sh DRIVE, where the folder DRIVE serves as the Windows drive
# of stubs/windows.sh. It writes the Install and Act7Updater keys into Mono's registry, as the
# program reads them on 64-bit Windows, and makes the install folder with a few of its files.
set -e
[ $# -eq 1 ] || { echo "usage: $0 DRIVE" >&2; exit 2; }
drive=$(mkdir -p "$1" && cd "$1" && pwd)
source "$(dirname "$0")/windows.sh"

regkey "$machine" 'Software\Wow6432Node\ACT\Install' "InstallPath=$drive\\Program Files (x86)\\ACT\\ACT for Windows\\" \
  Type=Premium ProductID=ACT!Premium 'ProdGUID={6BB3E846-A884-44A9-93C3-10120F998D99}'
regkey "$machine" 'Software\Wow6432Node\ACT\Act7Updater' LastAppliedUpdateVersion=15.1.108.0
install="$drive/Program Files (x86)/ACT/ACT for Windows"
mkdir -p "$install"
touch "$install/ActSage.exe" "$install/Act.Framework.Interop.dll" "$install/AdErrorhandling.dll"

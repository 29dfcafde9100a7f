#!/usr/bin/env bash
# Starts Financier: builds it when needed, then runs it with Mono, doing what Windows and the
# program's installer do for it. The display comes from the environment (DISPLAY).
set -e
here=$(cd "$(dirname "$0")" && pwd)
out="$here/src/bin/Debug/net48"
if [ ! -f "$out/Financier.exe" ] || [ -n "$(find "$here/src" "$here/stubs" -newer "$out/Financier.exe" -type f -not -path '*/bin/*' -not -path '*/obj/*' | head -n 1)" ]; then
  dotnet build "$here/src/Financier.vbproj" -nologo -v quiet -clp:ErrorsOnly >&2
fi
export APPDATA="${APPDATA:-$HOME/.config}"
export USERPROFILE="${USERPROFILE:-$HOME}"
export USERNAME="${USERNAME:-$(id -un)}"
export COMPUTERNAME="${COMPUTERNAME:-$(hostname)}"
export MONO_IOMAP=all
# No sound card: ALSA's null device stands in for it (stubs/asound.conf).
[ -e /dev/snd ] || export ALSA_CONFIG_PATH="/usr/share/alsa/alsa.conf:$(cd "$(dirname "$0")" && pwd)/stubs/asound.conf"
# The program reads its resources from GetFolderPath(ProgramFilesX86)\GalnoTor Systems\Resources,
# which is /GalnoTor Systems/Resources under Mono.
resources="/GalnoTor Systems/Resources"
if [ ! -d "$resources" ]; then
  mkdir -p "$resources"
  cp -r "$out/Resources/." "$resources/"
fi
exec mono "$out/Financier.exe" "$@"

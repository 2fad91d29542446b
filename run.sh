#!/usr/bin/env bash
# Starts one program of the suite from bin/ under Mono: ./run.sh NAME [arguments]
# (NAME is TAVST, TAVUS, TAVRN, TAVUT or ELVILOR).
name="$1"; shift
# TEMP and windir stand in for the folders that Windows always names.
export MONO_IOMAP=all TEMP="${TEMP:-/tmp}" windir="${windir:-C:\\Windows}"
bin="$(cd "$(dirname "$0")" && pwd)/bin"
# With no sound card, sounds go to ALSA's null device (stubs/Sound), else playing one never returns.
[ -e /proc/asound/cards ] || export ALSA_CONFIG_PATH="${ALSA_CONFIG_PATH:-$bin/asound.conf}"
# bin/NAME is the Mono runtime under the program's name, so that the process is named NAME.
exec "$bin/$name" "$bin/$name.exe" "$@"

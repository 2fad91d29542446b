#!/usr/bin/env bash
# Starts one program of the suite from bin/ under Mono: ./run.sh NAME [arguments]
# (NAME is TAVST, TAVUS, TAVRN, TAVUT or ELVILOR).
name="$1"; shift
export MONO_IOMAP=all TEMP="${TEMP:-/tmp}"
exec mono "$(cd "$(dirname "$0")" && pwd)/bin/$name.exe" "$@"

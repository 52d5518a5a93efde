#!/usr/bin/env bash
# Starts the plug-in in the AutoCAD / Plant 3D host stand-in (stubs/AcadHost), which reads the
# command line from standard input. Usage: ./start.sh [--project FOLDER] [DRAWING] [< commands]
here=$(cd "$(dirname "$0")" && pwd)
export MONO_IOMAP=all
cmd=(mono "$here/stubs/AcadHost/bin/Debug/net48/AcadHost.exe"
     "$here/DRALAVIKVelvavex4Plant3D/src/bin/Debug/net48/DRALAVIKVelvavex4Plant3D.dll" "$@")
if [ -z "${DISPLAY:-}" ]; then exec xvfb-run -a "${cmd[@]}"; else exec "${cmd[@]}"; fi

#!/usr/bin/env bash
# The README's start: lays out the sample ERP folders on the drive as OblaVel expects to be
# run (/Softtran with the program beside Clases_Aia.dll, /Almacen, /Softcon), starts the
# stand-ins and runs OblaVel from /Softtran.
source "$(dirname "$0")/standins.sh"
cp -r "$top/stubs/sample/drive/." /
cp "$top"/src/bin/Debug/net48/* /Softtran/
cp "$tool" /Softcon/Softarch.exe
cd /Softtran
$mono_paths OblaVel.exe

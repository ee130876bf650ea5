# Sourced by the README's commands (stubs/start.sh, tests/run.sh): builds OblaVel with its
# stand-ins, points the update server's name at this machine, and starts the FTP stand-in on
# a fresh copy of the sample root ($OBLAVEL_FTP_ROOT) and the SQL Server stand-in on a copy of
# the sample script ($OBLAVEL_SQL_SCRIPT). Both stop when the sourcing script ends.
set -e
top=$(cd "$(dirname "${BASH_SOURCE[0]}")/.." && pwd)
work=${OBLAVEL_WORK:-/tmp/oblavel}
export OBLAVEL_FTP_ROOT=$work/ftp OBLAVEL_SQL_SCRIPT=$work/erp.sql
dotnet build "$top/${OBLAVEL_PROJECT:-src/OblaVel.vbproj}" -nologo -v q
dotnet build "$top/stubs/ErpTool/ErpTool.vbproj" -nologo -v q
gcc -shared -fPIC -O2 -o "$top/stubs/winpath/winpath.so" "$top/stubs/winpath/winpath.c" -ldl
grep -q "ftp.updates.example" /etc/hosts || echo "127.0.0.1 ftp.updates.example" >> /etc/hosts

rm -rf "$work" && mkdir -p "$work" && cp -r "$top/stubs/sample/ftp" "$OBLAVEL_FTP_ROOT"
cp "$top/stubs/sample/erp.sql" "$OBLAVEL_SQL_SCRIPT"
tool=$top/stubs/ErpTool/bin/Debug/net48/ErpTool.exe
updates=$OBLAVEL_FTP_ROOT/httpdocs/Renlenia_Update
cp "$tool" "$updates/SOFTTRAN/AIASYNC.EXE" && cp "$tool" "$updates/SOFTGES/AIASYNC.EXE" && cp "$tool" "$updates/SOFTCON/Softarch.exe"

/usr/bin/python3 "$top/stubs/ftp_server.py" "$OBLAVEL_FTP_ROOT" "<ftp-user>" "<ftp-password>" 2> "$work/ftp.log" &
ftp_pid=$!
/usr/bin/python3 "$top/stubs/tds_server.py" "$OBLAVEL_SQL_SCRIPT" 2> "$work/tds.log" &
tds_pid=$!
trap 'kill $ftp_pid $tds_pid 2> /dev/null' EXIT
for port in 21 1433; do
    for i in $(seq 50); do (echo > /dev/tcp/127.0.0.1/$port) 2> /dev/null && break; sleep 0.2; done
done
export MONO_IOMAP=all
mono_paths="env LD_PRELOAD=$top/stubs/winpath/winpath.so mono"

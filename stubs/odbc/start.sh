#!/bin/bash
# Starts the ODBC stand-ins (idempotent, installs nothing): builds the Setup library, the Access
# driver shim and the text/xls driver, registers them in .run/odbc/odbcinst.ini, prepares the
# sample data and Mono's System.Data with the ODBC metadata resource, writes .run/env.odbc.sh.
set -e
HERE=$(cd "$(dirname "$0")" && pwd)
REPO=$(cd "$HERE/../.." && pwd)
RUN=$REPO/.run
OUT=$RUN/odbc
MDB=/usr/lib/$(gcc -print-multiarch)/odbc
mkdir -p "$OUT/lib" "$OUT/mono" "$OUT/sample/folder" "$RUN/registry"

build() { # output source gcc-arguments...
    local out=$1 src=$2; shift 2
    [ "$out" -nt "$src" ] || gcc -shared -fPIC -O2 -Wall -Wno-format-truncation -o "$out" "$src" "$@"
}
build "$OUT/lib/libodbcsetup.so" "$HERE/setup.c" -lodbcinst
build "$OUT/lib/libmdbshim.so" "$HERE/mdbshim.c" -Wl,--no-as-needed -L"$MDB" -Wl,-rpath,"$MDB" -l:libmdbodbc.so -lodbcinst
build "$OUT/lib/libtextxls.so" "$HERE/textxls/textxls.c" -lfreexl -lodbcinst

# Drivers: replace our sections, keep everyone else's (e.g. [SQL Server]).
INST=$OUT/odbcinst.ini
touch "$INST" "$OUT/odbc.ini"
awk '/^\[/ { skip = ($0 ~ /^\[(Microsoft Access Driver \(\*\.mdb(, \*\.accdb)?\)|Microsoft Visual FoxPro Driver|Exa Development Driver \(\*\.xhs\)|Oracle ODBC Driver)\]$/) } !skip' "$INST" > "$INST.tmp"
cat >> "$INST.tmp" <<X
[Microsoft Access Driver (*.mdb)]
Driver=$OUT/lib/libmdbshim.so
Setup=$OUT/lib/libodbcsetup.so

[Microsoft Visual FoxPro Driver]
Driver=$OUT/lib/libtextxls.so
Setup=$OUT/lib/libodbcsetup.so

[Exa Development Driver (*.xhs)]
Driver=$OUT/lib/libtextxls.so
Setup=$OUT/lib/libodbcsetup.so

[Oracle ODBC Driver]
Setup=$OUT/lib/libodbcsetup.so

[Microsoft Access Driver (*.mdb, *.accdb)]
Driver=$OUT/lib/libmdbshim.so
Setup=$OUT/lib/libodbcsetup.so

X
mv "$INST.tmp" "$INST"

# A Windows user profile comes with the user DSN "MS Access Database" (of the driver above, which
# none of the program's modes lists); it is added the same way.
ODBCSYSINI=$OUT ODBCINI=$OUT/odbc.ini python3 -c 'import ctypes; ctypes.CDLL("libodbcinst.so.2").SQLConfigDataSource(None, 1, b"Microsoft Access Driver (*.mdb, *.accdb)", b"DSN=MS Access Database\0\0")'

# Sample data: a folder of .ini tables, a workbook, an Access file (node-adodb's example, MIT).
cp "$HERE/sample/users.ini" "$OUT/sample/folder/users.ini"
gzip -dc "$HERE/sample/users.mdb.gz" > "$OUT/sample/users.mdb"
/usr/bin/python3 - "$HERE/sample/users.ini" "$OUT/sample/users.xls" <<'X'
import csv, sys, xlwt
book = xlwt.Workbook()
sheet = book.add_sheet("users")
for r, row in enumerate(csv.reader(open(sys.argv[1], newline=""))):
    for c, v in enumerate(row):
        sheet.write(r, c, int(v) if v.isdigit() else v)
book.add_sheet("Sheet2")
book.save(sys.argv[2])
X

# Mono's System.Data.dll plus the ODBC metadata resource, loaded first through MONO_PATH.
if [ ! -s "$OUT/mono/System.Data.dll" ]; then
    M=/usr/lib/mono/4.5
    PKG=${NUGET_PACKAGES:-$HOME/.nuget/packages}/system.data.odbc/8.0.1/runtimes/linux/lib/net8.0/System.Data.Odbc.dll
    CECIL=$(ls /usr/lib/mono/gac/Mono.Cecil/0.11*/Mono.Cecil.dll | head -1)
    VBC=$(ls /usr/share/dotnet/sdk/*/Roslyn/bincore/vbc.dll | sort -V | tail -1)
    [ -f "$PKG" ] || { echo "odbc: $PKG missing, run stubs/odbc/install.sh" >&2; exit 1; }
    dotnet "$VBC" -nologo -noconfig -nostdlib -sdkpath:$M -vbruntime:$M/Microsoft.VisualBasic.dll \
        -r:$M/mscorlib.dll -r:$M/System.dll -r:$M/System.Core.dll -r:$M/Facades/netstandard.dll \
        -r:"$CECIL" -out:"$OUT/OdbcMetaData.exe" "$HERE/OdbcMetaData.vb" >/dev/null
    mono "$OUT/OdbcMetaData.exe" $M/System.Data.dll "$PKG" "$OUT/mono/System.Data.dll"
fi

cat > "$RUN/env.odbc.sh" <<X
# odbc: unixODBC ini files, Mono registry root, System.Data with the ODBC metadata resource
export ODBCSYSINI=$OUT
export ODBCINI=$OUT/odbc.ini
export MONO_REGISTRY_PATH=$RUN/registry
export MONO_PATH=$OUT/mono\${MONO_PATH:+:\$MONO_PATH}
X
echo "odbc: ready ($OUT)"

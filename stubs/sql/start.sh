#!/bin/bash
# Starts the SQL Server stand-ins: builds (when their sources changed) the TDS server (TdsServer,
# standing in for SQL Server, on 127.0.0.1:1433 over SQLite files in .run/sql/data, seeded from
# seed/*.sql) and the "SQL Server" ODBC browse driver (browse/, standing in for SQLSRV32.DLL),
# registers the driver in .run/odbc/odbcinst.ini, writes the NTLM accounts for Windows login
# (gss-ntlmssp) and the clients' environment to .run/env.sql.sh. Idempotent.
set -e
HERE=$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)
ROOT=$(cd "$HERE/../.." && pwd)
RUN=$ROOT/.run
R=$RUN/sql
ODBC=$RUN/odbc
PW='Pa55word.2026'
mkdir -p "$R/data" "$ODBC"

# 1. Build the server and the driver when missing or older than their sources.
if [ ! -f "$R/server/TdsServer.exe" ] || [ -n "$(find "$HERE/TdsServer" -name '*.vb*' -newer "$R/server/TdsServer.exe")" ]; then
  dotnet build "$HERE/TdsServer/TdsServer.vbproj" -nologo -v q -o "$R/server" \
    -p:BaseIntermediateOutputPath="$R/server/obj/" >"$R/build.log" 2>&1 || { cat "$R/build.log" >&2; exit 1; }
fi
SO=$R/libsqlbrowse.so
if [ ! -f "$SO" ] || [ "$HERE/browse/sqlbrowse.c" -nt "$SO" ]; then
  gcc -shared -fPIC -O2 -Wl,-Bsymbolic -o "$SO" "$HERE/browse/sqlbrowse.c" -lodbcinst -lgssapi_krb5
fi

# 2. Register the driver: replace only our own [SQL Server] section of odbcinst.ini.
INI=$ODBC/odbcinst.ini
touch "$INI"
awk '/^\[/{skip = ($0 == "[SQL Server]")} !skip' "$INI" > "$INI.tmp"
printf '[SQL Server]\nDescription = SQL Server browse stand-in (stubs/sql/browse)\nDriver = %s\nServers = localhost\n\n' \
  "$SO" >> "$INI.tmp"
mv "$INI.tmp" "$INI"

# 3. Windows login through gss-ntlmssp: the server's accounts (the directory's users and
#    Administrator, domain AD), and the credential of the Windows session the clients run as.
{
  echo "AD:Administrator:$PW"
  tail -n +2 "$ROOT/stubs/directory/users.tsv" | cut -f1 | grep -v '^$' | sed "s/^/AD:/; s/\$/:$PW/"
} > "$R/ntlm.users"
echo "AD:Administrator:$PW" > "$R/ntlm.client"
echo "gssntlmssp_v1 1.3.6.1.4.1.311.2.2.10 $(ls /usr/lib/*/gssntlmssp/gssntlmssp.so | head -1)" > "$R/gss-mech.conf"

# 4. Start the server (it seeds missing databases itself) and wait for the port.
up() { (exec 3<>/dev/tcp/127.0.0.1/1433) 2>/dev/null; }
if ! { [ -f "$R/server.pid" ] && kill -0 "$(cat "$R/server.pid")" 2>/dev/null; }; then
  GSS_MECH_CONFIG=$R/gss-mech.conf NTLM_USER_FILE=$R/ntlm.users setsid nohup mono "$R/server/TdsServer.exe" \
    "$R/data" "$HERE/seed" "$HERE/logins.txt" 1433 >"$R/server.log" 2>&1 </dev/null &
  echo $! > "$R/server.pid"
fi
for i in $(seq 60); do up && break; sleep 0.5; done
up || { echo "TDS server does not answer; see $R/server.log" >&2; exit 1; }

# 5. The clients' environment (SqlClient's Integrated Security and the browse driver).
cat > "$RUN/env.sql.sh" <<ENV
export ODBCSYSINI='$ODBC'
export ODBCINI='$ODBC/odbc.ini'
export GSS_MECH_CONFIG='$R/gss-mech.conf'
export NTLM_USER_FILE='$R/ntlm.client'
export NTLMUSER='Administrator'
ENV
echo "sql: TDS server on 127.0.0.1:1433 (databases: $(cd "$R/data" && ls *.db | sed 's/\.db$//' | paste -sd,)), driver [SQL Server] in $INI"

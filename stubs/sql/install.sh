#!/bin/bash
# Installs what the SQL Server stand-ins need on a clean Debian 12: mono and Mono.Data.Sqlite for the
# TDS server (built with the dotnet SDK the project already needs), unixODBC, gcc and the GSSAPI
# headers for the browse driver, and gss-ntlmssp for Windows login.
set -e
export DEBIAN_FRONTEND=noninteractive
apt-get update -q
apt-get install -y -q --no-install-recommends mono-devel libmono-sqlite4.0-cil libsqlite3-0 unixodbc \
  unixodbc-dev odbcinst gcc libc6-dev libkrb5-dev libgssapi-krb5-2 gss-ntlmssp

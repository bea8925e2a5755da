#!/bin/bash
# Installs what the ODBC stand-ins need: unixODBC (driver manager + installer library), Debian's
# mdbtools ODBC driver, libfreexl (reads .xls), python3-xlwt (writes the sample .xls), gcc, Mono and
# Mono.Cecil (for the System.Data metadata step), and from NuGet .NET's System.Data.Odbc package,
# whose ODBC metadata resource Mono's System.Data.dll lacks.
set -e
export DEBIAN_FRONTEND=noninteractive
apt-get update -qq
apt-get install -y -qq gcc mono-devel libmono-cecil-private-cil unixodbc unixodbc-dev odbcinst \
    odbc-mdbtools libfreexl-dev python3-xlwt >/dev/null
T=$(mktemp -d)
cat > "$T/fetch.csproj" <<'X'
<Project Sdk="Microsoft.NET.Sdk"><PropertyGroup><TargetFramework>net8.0</TargetFramework></PropertyGroup>
<ItemGroup><PackageDownload Include="System.Data.Odbc" Version="[8.0.1]" /></ItemGroup></Project>
X
dotnet restore "$T/fetch.csproj" >/dev/null
rm -rf "$T"

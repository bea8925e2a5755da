#!/bin/bash
# Installs what the Active Directory stand-in needs on a clean Debian 12: Samba AD DC, ldb tools,
# and mono to run the LDAP proxy (built with the dotnet SDK, which the project already needs).
set -e
export DEBIAN_FRONTEND=noninteractive
apt-get update -q
apt-get install -y -q --no-install-recommends samba samba-ad-provision samba-dsdb-modules \
  samba-vfs-modules ldb-tools mono-devel ca-certificates

#!/usr/bin/env bash
# Does what the installer does on Windows: the data folders, the settings files (INI files
# <CommonApplicationData>\<key>.sreg, which the programs would otherwise create through a
# MessageBox) and the server's database. What already exists is kept.
set -euo pipefail
cd "$(dirname "$0")"
data=/usr/share            # CommonApplicationData under Mono
settings=$data/Software/DriveSensorManagement
user=$(id -un)

mkdir -p "$data/DriveSensorManagement/Client" "$data/DriveSensor" "$settings/Client"
[ -e "$settings/Client.sreg" ] || printf '[REG]\nMode=Online\nIPAddress=127.0.0.1\nPortNo=49200\nDriveSensorPath=%s\n' \
    "$PWD/install/DriveSensor.exe" > "$settings/Client.sreg"
[ -e "$settings/Client/$user.sreg" ] || : > "$settings/Client/$user.sreg"
[ -e "$settings/Server.sreg" ] || printf '[REG]\nPortNo=49200\n' > "$settings/Server.sreg"
[ -e "$data/DriveSensorManagement/dsmDatabase.dsm" ] || \
    sqlite3 "$data/DriveSensorManagement/dsmDatabase.dsm" < 004_dsmRetriever/src/dsmDatabase.sql

#!/usr/bin/env bash
# Starts one program under Mono and Xvfb on this machine's MariaDB (bash .ci/db-start first):
#   bash start.sh 003 [ARGS]     UtilitaireSansPapier (ARGS: files to file, -email:from|to|subject|path,
#                                -AutoParseFolder, -AutoInsertTache path)
#   bash start.sh 002            IniVerifierUpdater
#   bash start.sh 004            CydeVan, on the same settings file (no file yet: a first run)
# It builds the program, makes its database when missing (the 1.09 schema, brought to 1.19 by the
# upgrade), and writes the
# settings file (XDG_CONFIG_HOME=$PWD/.run) pointing at it.
set -eu
cd "$(dirname "$0")"
part=$1; shift
db=evroren_run
export XDG_CONFIG_HOME=$PWD/.run MONO_IOMAP=all
my() { mysql -h127.0.0.1 -P3308 -uevroren -pevroren "$@"; }
prepare_db() {
  if ! my -e "USE $db" 2>/dev/null; then
    my -e "CREATE DATABASE $db"
    my $db < 001_BelmeRen/src/Schema_1_09.sql
    fresh=1
  fi
  mkdir -p .run/Evroren
  printf 'CurrentIP=localhost;port=3308\nCurrentDBName=%s\nCurrentDBUserName=evroren\nCurrentDBUserPass=evroren\n' $db > .run/Evroren/Settings.ini
  if [ -n "${fresh:-}" ]; then  # 1.09 to 1.19 through ChangementBD, as the library's example does
    dotnet build 001_BelmeRen/example/Example.vbproj -v q -nologo >/dev/null
    mono 001_BelmeRen/example/bin/Debug/net48/Example.exe .run/Evroren/Settings.ini
  fi
}
case $part in
  003) dotnet build 003_UtilitaireSansPapier/src/UtilitaireSansPapier.vbproj -v q -nologo >/dev/null
       prepare_db
       printf 'ClientUpdateDbName=%s\nScanStoragePath=%s\nNormalVelvovoIsLocal=False\n' $db "$PWD/.run/scan" >> .run/Evroren/Settings.ini
       mkdir -p .run/scan
       exec xvfb-run -a mono 003_UtilitaireSansPapier/src/bin/Debug/net48/UtilitaireSansPapier.exe "$@" ;;
  002) dotnet build 002_IniVerifierUpdater/src/IniVerifierUpdater.vbproj -v q -nologo >/dev/null
       prepare_db
       exec xvfb-run -a mono 002_IniVerifierUpdater/src/bin/Debug/net48/IniVerifierUpdater.exe "$@" ;;
  004) dotnet build 004_CydeVan/src/CydeVan.vbproj -v q -nologo >/dev/null
       exec xvfb-run -a mono 004_CydeVan/src/bin/Debug/net48/CydeVan.exe "$@" ;;
  *) echo "unknown part $part" >&2; exit 2 ;;
esac

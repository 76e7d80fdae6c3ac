#!/bin/sh
# Avvia CubeOffice sotto Mono (dopo la build del README). Prima mette i file dati dove il programma li
# cerca, come farebbe l'installazione: sotto Mono CommonApplicationData e' /usr/share, quindi
#   /usr/share/Obsato/Cube-link/            cartella dati (initfile.lst e i file che elenca, version.ini,
#                                           database dei datum ReferenceSystemsData.db3, vect/ras2vec.exe)
#   /usr/share/Obsato/Cube-link/Language/   file delle lingue (Italiano.txt, English.txt)
#   /usr/share/ObsatoSrl/Obsato.ini         lingua scelta (0 italiano, 1 inglese), se non c'e' gia'
#   /etc/fonts/conf.d/31-cubeoffice-arial.conf   Liberation Sans offerto come Arial (fonts-liberation)
# e, dove non c'e' nessuna stampante, la stampante CUPS "PDF" che scrive file PDF (cups-pdf, in ~/PDF di chi stampa).
# Senza DISPLAY il programma parte sotto Xvfb. Con --dati mette solo i file (per i test che creano rito).
set -e
cd "$(dirname "$0")/.."
COMUNI=/usr/share
DATI=$COMUNI/Obsato/Cube-link
SU=; [ "$(id -u)" = 0 ] || SU=sudo
$SU mkdir -p "$DATI/Language" "$DATI/vect" "$COMUNI/ObsatoSrl"
$SU cp -r 001_CubeOffice/Data/Obsato "$COMUNI/"
$SU cp 001_CubeOffice/Language/*.txt "$DATI/Language/"
$SU cp 006_RefSystemDatum/src/bin/Debug/ReferenceSystemsData.db3 "$DATI/"
# il vettorizzatore ras2vec.exe del comando Vettorizza (initfile.lst lo copia nella vect delle risorse): il sostituto stubs/ras2vec
$SU cp stubs/ras2vec/bin/Debug/ras2vec.exe "$DATI/vect/"
# la calcolatrice calc.exe del pulsante accanto alla riga di comando: il sostituto stubs/calc (xcalc), sul PATH
$SU ln -sf "$PWD/stubs/calc/calc.exe" /usr/local/bin/calc.exe
[ -f "$COMUNI/ObsatoSrl/Obsato.ini" ] || $SU cp 001_CubeOffice/Data/ObsatoSrl/Obsato.ini "$COMUNI/ObsatoSrl/"
# il convertitore conv (JPEG -> TIFF) che frmGeoTif chiama: il sostituto stubs/conv, sul PATH
$SU ln -sf "$PWD/stubs/conv/conv" /usr/local/bin/conv
# lo strumento GIS gis_exe.exe (importa shapefile e raster GIS) che InOutData chiama: il sostituto stubs/gis_exe, sul PATH
$SU ln -sf "$PWD/stubs/gis_exe/gis_exe.exe" /usr/local/bin/gis_exe.exe
# il programma scrive nella cartella dati (Photos, Data, Jobs, attivazione) e nel file ini
[ -z "$SU" ] || $SU chown -R "$(id -u):$(id -g)" "$COMUNI/Obsato" "$COMUNI/ObsatoSrl"
ARIAL=001_CubeOffice/Data/fontconfig/31-cubeoffice-arial.conf
cmp -s $ARIAL /etc/fonts/conf.d/31-cubeoffice-arial.conf || { $SU cp $ARIAL /etc/fonts/conf.d/ && $SU fc-cache -f; }
# stampante: cupsd si avvia se non gira; la stampante PDF si aggiunge solo se non ce n'e' nessuna
LC_ALL=C lpstat -r | grep -qx "scheduler is running" || $SU cupsd
lpstat -v >/dev/null 2>&1 || { $SU lpadmin -p PDF -v cups-pdf:/ -E -m lsb/usr/cups-pdf/CUPS-PDF_opt.ppd && $SU lpadmin -d PDF; }
[ "$1" != "--dati" ] || exit 0
export MONO_IOMAP=all
PROGRAMMA=001_CubeOffice/src/bin/Debug/CubeOffice.exe
if [ -n "$DISPLAY" ]; then exec mono "$PROGRAMMA" "$@"; else exec xvfb-run -a mono "$PROGRAMMA" "$@"; fi

#!/usr/bin/env bash
# Starts the program as the README says: the SQL Server stand-in (data in run/db), the registry's
# "Data Source" and "Language" pointing at it and the machine's ProductID, both databases installed
# on first use, a PDF printer as default when there is none, then the desktop program under Xvfb
# (default; further arguments go to it, e.g. /demo) or, with "web", the web site on http://127.0.0.1:8090/.
set -e
cd "$(dirname "$0")/.."
export MONO_IOMAP=all HHCTRL_LOG=run/hhctrl.log
mkdir -p run/db
mono bin/SqlServer/SqlServer.exe --data run/db --port 0 --browser-port 1434 > run/sql.log &
trap "kill $!" EXIT
sleep 2
csharp -e 'var k = @"HKEY_LOCAL_MACHINE\Software\Ralravik\Telecontrollo"; Microsoft.Win32.Registry.SetValue(k, "Data Source", "STANDIN"); Microsoft.Win32.Registry.SetValue(k, "Language", "Ita.xml"); Microsoft.Win32.Registry.SetValue(@"HKEY_LOCAL_MACHINE\Software\Microsoft\Windows NT\CurrentVersion", "ProductID", "55274-642-1234567-23456");'
csharp -r:bin/UtenteMDI/ConfigurazioneDB.dll -e 'var i = new ConfigurazioneDB.cInstallDB(); i.DataSource = "STANDIN"; if (!i.InstallaDatabase()) print(i.ExMessage);'
if ! lpstat -d | grep -q :; then
  lpstat -r | grep -q " is running" || { mkdir -p /run/cups; cupsd; }
  lpadmin -p PDF -v cups-pdf:/ -E -m lsb/usr/cups-pdf/CUPS-PDF_opt.ppd; lpadmin -d PDF
fi
if [ "$1" = web ]; then
  xvfb-run -a -s "-screen 0 1280x1024x24" mono bin/WebHost/WebHost.exe --root web --address 127.0.0.1 --port 8090
else
  make -s -C stubs/GsmModem
  xvfb-run -a -s "-screen 0 1280x1024x24" env LD_PRELOAD="$PWD/stubs/GsmModem/libptyserial.so" mono bin/UtenteMDI/UtenteMDI.exe "$@"
fi

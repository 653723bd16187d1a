#!/usr/bin/env bash
# Builds the library, the stand-ins, the tests and the example, starts the loopback services the
# tests use when they are not running (MariaDB, an SMTP server, CUPS with a PDF printer, the GSM
# modem stand-in behind a pty), then runs every test under Mono inside xvfb-run.
set -euo pipefail
cd "$(dirname "$0")/.."
top=$(pwd)
run=/tmp/velberel
mkdir -p $run

for p in src/VelbeRel.vbproj stubs/GsmModem/GsmModem.vbproj tests/Tests.vbproj examples/Example.vbproj; do
  dotnet build "$p" -nologo -v q -clp:ErrorsOnly
done

# MariaDB, with the test login; the mail manager creates its database on first use.
if ! mysqladmin ping --silent >/dev/null 2>&1; then
  mkdir -p /run/mysqld && chown mysql:mysql /run/mysqld
  (mysqld_safe >$run/mysqld.log 2>&1 &)
  for i in $(seq 60); do mysqladmin ping --silent >/dev/null 2>&1 && break; sleep 1; done
fi
mysql -e "CREATE USER IF NOT EXISTS 'velberel'@'%' IDENTIFIED BY 'velberel'; GRANT ALL ON *.* TO 'velberel'@'%' WITH GRANT OPTION"

# SMTP server printing each message it receives.
if ! (echo >/dev/tcp/127.0.0.1/2525) 2>/dev/null; then
  (/usr/bin/python3 -u -m aiosmtpd -n -l 127.0.0.1:2525 >>$run/smtp.log 2>&1 &)
  for i in $(seq 30); do (echo >/dev/tcp/127.0.0.1/2525) 2>/dev/null && break; sleep 0.5; done
fi

# CUPS with the cups-pdf queue PDF as the default printer.
pgrep -x cupsd >/dev/null || cupsd
for i in $(seq 30); do lpstat -r >/dev/null 2>&1 && break; sleep 0.5; done
lpstat -p PDF >/dev/null 2>&1 || lpadmin -p PDF -E -v cups-pdf:/ -P /usr/share/ppd/cups-pdf/CUPS-PDF_opt.ppd
lpadmin -d PDF

# The GSM modem stand-in on a pty; COM5 names it.
if ! pgrep -f "link=$run/gsm" >/dev/null; then
  (socat pty,raw,echo=0,link=$run/gsm EXEC:"mono $top/stubs/GsmModem/bin/Debug/net48/GsmModem.exe $run/pdu.log" >$run/socat.log 2>&1 &)
  for i in $(seq 30); do [ -e $run/gsm ] && break; sleep 0.2; done
fi

export COM5=$run/gsm PDU_LOG=$run/pdu.log SMTP_LOG=$run/smtp.log
export PDF_DIR=$(getent passwd "$(id -un)" | cut -d: -f6)/PDF
# The runner sits beside the tests, so the grid settings file lands there (Application.StartupPath).
cp ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/* tests/bin/Debug/net48/
# The tests keep their own registry: Mono keeps it under $HOME.
# A window manager makes a form active, so that SendKeys reaches it.
HOME=$(mktemp -d) MONO_IOMAP=all xvfb-run -a bash -c 'matchbox-window-manager -use_titlebar no >/dev/null 2>&1 & sleep 1
  exec mono --debug "$@"' - tests/bin/Debug/net48/xunit.console.exe tests/bin/Debug/net48/Tests.dll -parallel none "$@"

#!/bin/bash
# Starts the stand-in services (run as root; safe to run again): MariaDB standing in for SQL Server
# (database deve, login report/report, db/schema.sql and tests/data/sample.sql reloaded on every
# run) and CUPS with the CUPS-PDF printer PDF as the default printer.
set -e
root=$(cd "$(dirname "$0")/.." && pwd)
data=/var/lib/mysql
mark=$data/.report-lower-case-tables
log=/var/log/report-services.log

up() { mariadb-admin ping >/dev/null 2>&1; }   # 0 while the server answers
lctn() { mariadb -N -e 'SELECT @@lower_case_table_names'; }
stop_db() { up || return 0; mariadb-admin shutdown || true
  for i in $(seq 60); do up || return 0; sleep 1; done; echo "MariaDB did not stop" >&2; exit 1; }
start_db() { mkdir -p /run/mysqld; chown mysql:mysql /run/mysqld
  setsid mysqld_safe </dev/null >>$log 2>&1 &
  for i in $(seq 60); do up && return 0; sleep 1; done; echo "MariaDB did not start" >&2; exit 1; }

# MariaDB: the data dir must be initialised with lower_case_table_names=1 (the code names tables
# in mixed case). A data dir not initialised by this script (e.g. by the package) is re-initialised.
printf '[mysqld]\nlower_case_table_names=1\n' >/etc/mysql/mariadb.conf.d/99-report.cnf
if up && [ "$(lctn)" != 1 ]; then stop_db; fi
if [ ! -f $mark ]; then
  stop_db
  find $data -mindepth 1 -delete 2>/dev/null || mkdir -p $data
  chown mysql:mysql $data
  mariadb-install-db --user=mysql --datadir=$data >>$log 2>&1
  touch $mark
fi
up || start_db
[ "$(lctn)" = 1 ] || { echo "MariaDB runs without lower_case_table_names=1" >&2; exit 1; }
mariadb -e "CREATE DATABASE IF NOT EXISTS deve;
  CREATE OR REPLACE USER 'report'@'localhost' IDENTIFIED BY 'report';
  CREATE OR REPLACE USER 'report'@'127.0.0.1' IDENTIFIED BY 'report';
  CREATE OR REPLACE USER 'report'@'%' IDENTIFIED BY 'report';
  GRANT ALL ON deve.* TO 'report'@'localhost', 'report'@'127.0.0.1', 'report'@'%';"
mariadb deve <"$root/db/schema.sql"
mariadb deve <"$root/tests/data/sample.sql"
echo "MariaDB: database deve loaded (login report/report)"

# CUPS with the CUPS-PDF printer PDF as default.
ready() { lpstat -r 2>/dev/null | grep -qx 'scheduler is running'; }
ready || /usr/sbin/cupsd
for i in $(seq 30); do ready && break; sleep 1; done
ready || { echo "CUPS did not start" >&2; exit 1; }
# The PDF printer lists its named papers only: without the PPD's custom page size, "Custom" stays the
# settings window's own entry and is not a printer paper.
sed -e '/^\*VariablePaperSize/d; /^\*MaxMedia/d; /^\*ParamCustomPageSize/d; /AnySetup \*CustomPageSize/d' \
    -e '/^\*CustomPageSize True/,/^\*End/d' /usr/share/ppd/cups-pdf/CUPS-PDF_opt.ppd > /etc/cups/ppd-pdf-named-papers.ppd
msg=$(lpadmin -p PDF -E -v cups-pdf:/ -P /etc/cups/ppd-pdf-named-papers.ppd 2>&1) || { echo "$msg" >&2; exit 1; }
lpadmin -d PDF
out=$(sed -n 's/^Out[[:space:]]*//p' /etc/cups/cups-pdf.conf)   # cups-pdf's output dir per printing user
out=${out:-/var/spool/cups-pdf/\${USER\}}; out=${out//\$\{HOME\}/\$HOME}
echo "CUPS: default printer PDF; PDFs land in $out of the printing user (root: /root/PDF),"
echo "  jobs from unknown users in /var/spool/cups-pdf/ANONYMOUS"

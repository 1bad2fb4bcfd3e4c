#!/usr/bin/env bash
# services.sh: installs (when missing) and starts the services the tests use. Idempotent: run it
# on a clean Debian machine or again on one where everything already runs.
#   - CUPS (cupsd, started directly: no systemd) with one cups-pdf print queue per name in
#     PRINT_QUEUES below; KITCHEN1 is the default queue;
#   - Xvfb on display :99 (Windows Forms under Mono wants an X display);
#   - MariaDB on 127.0.0.1:3306 with database posjoborder and user pos (POSPRINTJOBORDER_DB);
#   - Debian's packages for those, and pdftotext (poppler-utils), Thai fonts (fonts-thai-tlwg)
#     and libgdiplus (Mono's System.Drawing, printing included).
# Source it (`. ./services.sh`) so that DISPLAY=:99 and PRINT_PDF_DIR reach the caller, or run
# it (`bash services.sh`). It returns/exits non-zero when a service can't be brought up.
#
# How tests find the PDFs: each job printed to queue Q becomes its own PDF file
#     $PRINT_PDF_DIR/Q/job_<CUPS job id>-<job title>.pdf      (PRINT_PDF_DIR=/var/spool/cups-pdf/out)
# e.g. `lp -d BAR note.txt` (request id BAR-12) -> /var/spool/cups-pdf/out/BAR/job_12-note.pdf.
# The title is the CUPS job title (`lp -t`, else the file name), with spaces and punctuation
# made '_', a short extension cut and at most 64 characters. Mono (6.8) drops
# PrintDocument.DocumentName, so every job printed from .NET is titled "Untitled":
# job_<id>-Untitled.pdf; find it by queue folder and job id, or as the new file in the folder.
# The file is complete once `lpstat -o Q` no longer lists the job (then poll the folder briefly,
# with a time limit); that takes well under a second here. The folders are world-writable, so a
# test may empty $PRINT_PDF_DIR/Q/ before it prints. Logs: /var/log/cups/cups-pdf-Q_log, error_log.

# Queues the tests use, each backed by cups-pdf; add names here.
PRINT_QUEUES="KITCHEN1 KITCHEN2 BAR CHECKER COPY DELIVERY KDS"
PRINT_DEFAULT_QUEUE="KITCHEN1"
export PRINT_PDF_DIR="${PRINT_PDF_DIR:-/var/spool/cups-pdf/out}"
export DISPLAY=:99
export POSPRINTJOBORDER_DB="${POSPRINTJOBORDER_DB:-Server=127.0.0.1;Port=3306;Database=posjoborder;Uid=pos;Pwd=pos;CharSet=utf8mb4}"

# The work runs in a subshell (a function whose body is ( ... )), so that `set -e` and the helper
# functions don't leak into a shell that sources this file; only the exports above do.
_services_sh_main() (
  set -euo pipefail
  umask 022
  export DEBIAN_FRONTEND=noninteractive

  log() { echo "services.sh: $*" >&2; }
  trap 'log "failed at line $LINENO: $BASH_COMMAND"' ERR

  # ---- 1. Debian packages ---------------------------------------------------------------------
  # x11-utils: xdpyinfo, to see whether :99 answers. fonts-dejavu-core: the Latin fallback font.
  local wanted=(cups cups-client printer-driver-cups-pdf ghostscript poppler-utils fonts-thai-tlwg
                fonts-dejavu-core xvfb xauth x11-utils libgdiplus mariadb-server mariadb-client)
  local missing=() p
  for p in "${wanted[@]}"; do
    dpkg-query -W -f='${Status}' "$p" 2>/dev/null | grep -q 'install ok installed' || missing+=("$p")
  done
  if [ ${#missing[@]} -gt 0 ]; then
    log "installing ${missing[*]}"
    apt-get update
    apt-get install -y --no-install-recommends "${missing[@]}"
  fi

  # cupsd runs a backend as root only when no one but root may run it (0700/0500), and cups-pdf
  # must run as root: keep it as the package sets it.
  local backend=/usr/lib/cups/backend/cups-pdf
  if [ "$(stat -c '%a %U' "$backend")" != "700 root" ]; then
    chown root:root "$backend"
    chmod 0700 "$backend"
  fi

  # ---- 2. cupsd -------------------------------------------------------------------------------
  cups_running() { LC_ALL=C lpstat -r 2>/dev/null | grep -qx 'scheduler is running'; }
  if ! cups_running; then
    log "starting cupsd"
    mkdir -p /run/cups /var/spool/cups /var/log/cups
    # No systemd here: cupsd puts itself in the background (not -f/-l, so IdleExitTimeout,
    # which applies only to on-demand starts, doesn't stop it).
    /usr/sbin/cupsd
    local i
    for i in $(seq 1 60); do
      cups_running && break
      sleep 0.5
    done
    cups_running || { log "cupsd did not start; see /var/log/cups/error_log"; return 1; }
  fi

  # ---- 3. cups-pdf queues -----------------------------------------------------------------------
  # cups-pdf reads /etc/cups/cups-pdf-NAME.conf instead of cups-pdf.conf for a queue whose
  # device URI is cups-pdf:/NAME; options not set there take cups-pdf's defaults. Each queue
  # writes to its own folder. Jobs of a known user (root too) run Ghostscript as that user;
  # jobs of unknown users run as AnonUser (nobody) into AnonDirName: the same folder here, so
  # the folders are 1777 and files are made readable by all (UserUMask/AnonUMask 0022).
  # Label 1 prefixes each file with job_<id>- so no job overwrites another.
  # The _noopt PPD: the _opt one sets its own defaults (Label 2, LogType 7...) that beat the
  # config file.
  local ppd=/usr/share/ppd/cups-pdf/CUPS-PDF_noopt.ppd
  mkdir -p "$PRINT_PDF_DIR"
  chmod 1777 "$PRINT_PDF_DIR"
  local q conf uri want_conf out
  for q in $PRINT_QUEUES; do
    mkdir -p "$PRINT_PDF_DIR/$q"
    chmod 1777 "$PRINT_PDF_DIR/$q"
    conf=/etc/cups/cups-pdf-$q.conf
    want_conf="# Written by services.sh for queue $q: one PDF per job in $PRINT_PDF_DIR/$q/
Out $PRINT_PDF_DIR/$q
AnonDirName $PRINT_PDF_DIR/$q
AnonUser nobody
Label 1
TitlePref 1
Truncate 64
Cut 3
UserUMask 0022
AnonUMask 0022
Grp lpadmin
DecodeHexStrings 1
Log /var/log/cups
LogType 3"
    if [ ! -f "$conf" ] || [ "$(cat "$conf")" != "$want_conf" ]; then
      printf '%s\n' "$want_conf" > "$conf"
      chmod 0644 "$conf"
    fi

    uri=$(LC_ALL=C lpstat -v "$q" 2>/dev/null | sed -n "s/^device for $q: //p" || true)
    [ "$uri" = "cups-pdf:/$q" ] || log "adding print queue $q"
    # Run every time (cheap and idempotent), so a queue changed by hand is set right again.
    # lpadmin warns that PPD drivers are deprecated; cups-pdf has no other form.
    # pdftocairo to turn PDF (what CUPS makes of a text file) into the PostScript that cups-pdf
    # takes: with the default renderer (Ghostscript) pdftotext can't read the text back.
    if ! out=$(lpadmin -p "$q" -v "cups-pdf:/$q" -P "$ppd" -D "$q (PDF to $PRINT_PDF_DIR/$q)" \
                 -o printer-error-policy=abort-job -o pdftops-renderer-default=pdftocairo \
                 -o printer-is-shared=false 2>&1); then
      log "lpadmin failed for $q: $out"
      return 1
    fi
    printf '%s\n' "$out" | grep -v -i -e deprecated -e '^$' >&2 || true
    # Enabled and accepting jobs, even if a failed job stopped the queue before.
    cupsenable "$q"
    cupsaccept "$q"
  done
  local default_q
  default_q=$(LC_ALL=C lpstat -d 2>/dev/null | sed -n 's/^system default destination: //p' || true)
  if [ "$default_q" != "$PRINT_DEFAULT_QUEUE" ]; then
    lpadmin -d "$PRINT_DEFAULT_QUEUE"
  fi

  # ---- 4. Xvfb on :99 -----------------------------------------------------------------------------
  x_answers() { xdpyinfo -display :99 >/dev/null 2>&1; }
  if ! x_answers; then
    # A lock or socket left by an Xvfb that is gone makes a new one refuse to start.
    local lockpid
    if [ -f /tmp/.X99-lock ]; then
      lockpid=$(tr -dc '0-9' < /tmp/.X99-lock || true)
      if [ -z "$lockpid" ] || ! kill -0 "$lockpid" 2>/dev/null; then
        rm -f /tmp/.X99-lock /tmp/.X11-unix/X99
      fi
    fi
    log "starting Xvfb on :99"
    mkdir -p /tmp/.X11-unix
    chmod 1777 /tmp/.X11-unix
    setsid -f Xvfb :99 -screen 0 1280x1024x24 -nolisten tcp >/tmp/xvfb-99.log 2>&1 < /dev/null
    local j
    for j in $(seq 1 40); do
      x_answers && break
      sleep 0.25
    done
    x_answers || { log "Xvfb did not answer on :99; see /tmp/xvfb-99.log"; return 1; }
  fi

  # ---- 5. MariaDB ---------------------------------------------------------------------------------
  # MariaDB stands in for the shop's MySQL server: on 127.0.0.1:3306, with the database and
  # user of POSPRINTJOBORDER_DB. The tests load db/schema.sql into it themselves.
  if ! mysqladmin --protocol=socket ping >/dev/null 2>&1; then
    log "starting MariaDB"
    mkdir -p /run/mysqld
    chown mysql:mysql /run/mysqld
    setsid -f mysqld_safe --user=mysql --bind-address=127.0.0.1 --port=3306 >/tmp/mariadb.log 2>&1 < /dev/null
    local k
    for k in $(seq 1 60); do
      mysqladmin --protocol=socket ping >/dev/null 2>&1 && break
      sleep 0.5
    done
    mysqladmin --protocol=socket ping >/dev/null 2>&1 || { log "MariaDB did not start; see /tmp/mariadb.log"; return 1; }
  fi
  mysql --protocol=socket -e "CREATE DATABASE IF NOT EXISTS posjoborder CHARACTER SET utf8mb4;
    CREATE USER IF NOT EXISTS 'pos'@'127.0.0.1' IDENTIFIED BY 'pos';
    CREATE USER IF NOT EXISTS 'pos'@'localhost' IDENTIFIED BY 'pos';
    GRANT ALL ON posjoborder.* TO 'pos'@'127.0.0.1';
    GRANT ALL ON posjoborder.* TO 'pos'@'localhost';"

  return 0
)

_services_sh_main
_services_sh_rc=$?
unset -f _services_sh_main
if [ "${BASH_SOURCE[0]}" != "$0" ]; then
  return "$_services_sh_rc"
else
  exit "$_services_sh_rc"
fi

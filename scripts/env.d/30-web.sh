# Web stand-ins (stubs/WebServices): the HTTP server of the cloud Web API and the SOAP services on
# 127.0.0.1:18080, and vsftpd on 127.0.0.1:2121 (passive 30000-30009) for the ShareBox downloads and the FTP client's uploads, with a
# local user "webftp" whose password is made once per machine. Sourced by scripts/env.sh; safe to source twice.
export WEB_STATE="${WEB_STATE:-/tmp/jalnorex-web}"   # maintenance status file, FTP root, logs, pids
web_up() { (exec 3<>"/dev/tcp/127.0.0.1/$1") 2>/dev/null; }
_web() {
  local i
  mkdir -p "$WEB_STATE/ftp" "$WEB_STATE/empty"
  [ -s "$WEB_STATE/ftp.pw" ] || (umask 077; head -c 12 /dev/urandom | base64 | tr -d '/+=' > "$WEB_STATE/ftp.pw")
  id -u webftp >/dev/null 2>&1 || useradd --system --no-create-home --home-dir "$WEB_STATE/ftp" --shell /bin/sh webftp
  echo "webftp:$(cat "$WEB_STATE/ftp.pw")" | chpasswd
  chown webftp "$WEB_STATE/ftp"
  # a vsftpd started with another checkout's configuration, or before its last change, is replaced
  if [ -f "$WEB_STATE/vsftpd.pid" ] && { [ "$(cat "$WEB_STATE/vsftpd.root" 2>/dev/null)" != "$ROOT" ] || [ "$ROOT/stubs/WebServices/vsftpd.conf" -nt "$WEB_STATE/vsftpd.pid" ]; } \
     && kill "$(cat "$WEB_STATE/vsftpd.pid")" 2>/dev/null; then
    for i in $(seq 50); do web_up 2121 || break; sleep 0.1; done
  fi
  if ! web_up 2121; then
    setsid vsftpd "$ROOT/stubs/WebServices/vsftpd.conf" -olocal_root="$WEB_STATE/ftp" -osecure_chroot_dir="$WEB_STATE/empty" \
      -oxferlog_file="$WEB_STATE/vsftpd.log" -ovsftpd_log_file="$WEB_STATE/vsftpd.log" </dev/null >>"$WEB_STATE/vsftpd.log" 2>&1 &
    echo $! > "$WEB_STATE/vsftpd.pid"; echo "$ROOT" > "$WEB_STATE/vsftpd.root"
  fi
  # a server started from another checkout, or before the last build of bin/WebServices.exe, is replaced
  if [ -f "$WEB_STATE/web.pid" ] && { [ "$(cat "$WEB_STATE/web.root" 2>/dev/null)" != "$ROOT" ] || [ "$ROOT/bin/WebServices.exe" -nt "$WEB_STATE/web.pid" ]; } \
     && kill "$(cat "$WEB_STATE/web.pid")" 2>/dev/null; then
    for i in $(seq 50); do web_up 18080 || break; sleep 0.1; done
  fi
  if ! web_up 18080; then
    setsid mono "$ROOT/bin/WebServices.exe" http://127.0.0.1:18080/ "$ROOT/stubs/WebServices/data" "$WEB_STATE" \
      webftp 127.0.0.1:2121 </dev/null >>"$WEB_STATE/web.log" 2>&1 &
    echo $! > "$WEB_STATE/web.pid"; echo "$ROOT" > "$WEB_STATE/web.root"
  fi
  for i in $(seq 50); do web_up 2121 && web_up 18080 && return 0; sleep 0.2; done
  echo "30-web: the web stand-ins did not start, see $WEB_STATE/*.log" >&2
}
_web

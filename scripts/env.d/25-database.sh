# Registry values of the database connection, read by part 006 (Connection) and by 003 (ScanSnapDataLogic):
# HKLM SOFTWARE\WOW6432Node\JalnorexSoftware\ePap\DataBase\<db> = Server, DataBase, UserID and Password, pointing at the
# SQL Server stand-in (stubs/SqlServer/settings.ini). Password is the stand-in's SqlPassword "P@ssw0rd" encrypted the way
# the code decrypts it. Written into Mono's machine store (MONO_REGISTRY_PATH, else /etc/mono/registry); safe to source twice.
# HKCU SOFTWARE\JalnorexSoftware\ePAP\DataBase\<db> = Server, the user's copy that MobileUtil switches to the local server and back.
_dbreg() {
  local root conf get store db dir
  root="$(cd "$(dirname "${BASH_SOURCE[0]}")/../.." && pwd)"
  conf="$root/stubs/SqlServer/settings.ini"
  [ -f "$conf" ] || return 0
  get() { sed -n "s/^$1=//p" "$conf" | tr -d '\r'; }
  store="${MONO_REGISTRY_PATH:-/etc/mono/registry}/LocalMachine/software/wow6432node/jalnorexsoftware/epap/database"
  for db in Pap05DB Pap05LogDB NMDB NMLogDB ShareDB; do
    dir="$store/$(echo "$db" | tr 'A-Z' 'a-z')"
    mkdir -p "$dir" || return 1
    printf '<values>\n<value name="Server"\ntype="string">%s,%s</value>\n<value name="DataBase"\ntype="string">%s</value>\n<value name="UserID"\ntype="string">%s</value>\n<value name="Password"\ntype="bytearray">%s</value>\n</values>\n' \
      "$(get ListenAddress)" "$(get ListenPort)" "$db" "$(get SqlUser)" "+1uawWnLjgmhVM6e20kg0XJF1grhOE48cC3ThbExE1c=" >"$dir/values.xml"
    # the user's copy of the server (HKCU), which the mobile switch saves and overwrites: written once, as the install does
    dir="$HOME/.mono/registry/CurrentUser/software/jalnorexsoftware/epap/database/$(echo "$db" | tr 'A-Z' 'a-z')"
    [ -f "$dir/values.xml" ] || { mkdir -p "$dir" && printf '<values>\n<value name="Server"\ntype="string">%s,%s</value>\n</values>\n' "$(get ListenAddress)" "$(get ListenPort)" >"$dir/values.xml"; }
  done
}
_dbreg

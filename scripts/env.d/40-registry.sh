# Registry values an installed e-PAP (on-premises office server), e-PAP cloud and ScanSnap Home leave on a user's
# machine, read by the tool (003) and the framework (001, 004): install flags, last user IDs, the e-PAP folder with its
# DataLib, the program folder, the cloud Web API on the web stand-in, the cloud export folder, and ScanSnap Home's
# version and App Paths keys with its PfuSsMonVL.ini, the SOAP services' addresses (DownloadManager, Yurikago) on the web
# stand-in, the ShareBox tool's system.ini, and the Remote Assistance starter's stand-in (stubs/RemoteAssistance) in the
# program folder's ePAP\System. The folders live under $EPAP_STATE and are created here. The cloud program (EPAPCLOUD.exe)
# and the tool's cloud mode read the ePAPCloud branch, so it holds the e-PAP folder and LocalType too.
# Mono's registry is a tree of values.xml files (HKLM under MONO_REGISTRY_PATH or /etc/mono/registry, HKCU under
# $HOME/.mono/registry, key folders in lower case, no 32/64-bit views: WOW6432Node is a plain subkey, so the HKLM
# e-PAP keys are written both with and without it). Other values of the same keys are kept; safe to source twice.
export EPAP_STATE="${EPAP_STATE:-/tmp/jalnorex-epap}"
_epapreg() {
  local s="$EPAP_STATE" api="http://127.0.0.1:18080/api" lm="${MONO_REGISTRY_PATH:-/etc/mono/registry}/LocalMachine" cu="$HOME/.mono/registry/CurrentUser"
  mkdir -p "$s/ePAP/DataLib" "$s/Program/ePAP" "$s/Program/ePAPCloud" "$s/ePAPCloud" "$s/ScanSnap Home" || return 1
  printf '[COMMON]\r\nVERSION=10.0.0.0\r\n' >"$s/ScanSnap Home/PfuSsMonVL.ini"
  mkdir -p "$s/Program/ePAP/System" && ln -sf "$ROOT/stubs/RemoteAssistance/startInvitation.exe" "$s/Program/ePAP/System/startInvitation.exe"
  mkdir -p "$s/Program/ePAP/Tools/JalnorexShareBox" && printf '[FTP]\r\nProtocol=ftp://\r\n' >"$s/Program/ePAP/Tools/JalnorexShareBox/system.ini"
  python3 - "$lm" "$cu" "$s" "$api" <<'PY'
import os, sys, xml.etree.ElementTree as ET
lm, cu, s, api = sys.argv[1:]
def put(root, key, name, kind, value):
    d = os.path.join(root, *key.lower().split("/"))
    os.makedirs(d, exist_ok=True)
    f = os.path.join(d, "values.xml")
    t = ET.parse(f).getroot() if os.path.exists(f) else ET.Element("values")
    for v in t.findall("value"):
        if v.get("name") == name: t.remove(v)
    ET.SubElement(t, "value", name=name, type=kind).text = value
    ET.ElementTree(t).write(f, encoding="unicode")
epap, cloud = "JalnorexSoftware/ePAP/", "JalnorexSoftware/ePAPCloud/"
for w in ("software/wow6432node/", "software/"):
    put(lm, w + epap + "InstallInfo", "Install", "string", "OK")
    put(lm, w + cloud + "InstallInfo", "Install", "string", "OK")
    put(lm, w + epap + "LoginInfo", "UserID", "string", "u1")
    put(lm, w + epap + "SystemInfo", "ePAPFolder", "string", s + "/ePAP\\")
    put(lm, w + epap + "SystemInfo", "LocalType", "int", "1")
for b in (epap, cloud):
    # ends with this machine's separator: Mono reads a backslash in a started program's arguments as an escape
    put(cu, "software/" + b + "InstallInfo", "InstallPosition", "string", s + "/Program/")
    put(cu, "software/" + b + "SystemInfo", "CommonApiUrl", "string", api + "/")
    put(cu, "software/" + b + "SystemInfo", "IconInfoApiUrl", "string", api + "/icon/geticonlist")
    put(cu, "software/" + b + "SystemInfo", "CloudApiRequestTimeout", "int", "100")
    put(cu, "software/" + b + "SystemInfo", "DownloadWebServiceURL", "string", api[:-len("api")])
    put(cu, "software/" + b + "SystemInfo", "YurikagoWebServiceUrl", "string", api[:-len("api")] + "webservice/")
    put(cu, "software/" + b + "SystemInfo", "ePAPFolder", "string", s + "/ePAP\\")
    put(cu, "software/" + b + "SystemInfo", "LocalType", "int", "1")
put(cu, "software/" + cloud + "SystemInfo", "ExportPath", "string", s + "/ePAPCloud")
put(cu, "software/" + cloud + "LoginInfo", "UserID", "string", "cloud01")
put(lm, "software/PFU/ScanSnap Software/ScanSnap Home", "Version", "string", "2.6.0")
app = "software/Microsoft/Windows/CurrentVersion/App Paths/PfuSsMon.exe"
put(lm, app, "", "string", s + "/ScanSnap Home/PfuSsMon.exe")
put(lm, app, "Path", "string", s + "/ScanSnap Home")
PY
}
_epapreg

# Registry value the framework program (PAP05.exe / EPAPCLOUD.exe) reads beyond 40-registry.sh: the address of the
# DownloadManager notice service (HKCU SystemInfo\DownloadWebServiceURL), here the web stand-in. Safe to source twice.
python3 - "$HOME/.mono/registry/CurrentUser" <<'PY'
import os, sys, xml.etree.ElementTree as ET
for branch in ("ePAP", "ePAPCloud"):
    d = os.path.join(sys.argv[1], "software", "jalnorexsoftware", branch.lower(), "systeminfo")
    os.makedirs(d, exist_ok=True)
    f = os.path.join(d, "values.xml")
    t = ET.parse(f).getroot() if os.path.exists(f) else ET.Element("values")
    for v in t.findall("value"):
        if v.get("name") == "DownloadWebServiceURL": t.remove(v)
    ET.SubElement(t, "value", name="DownloadWebServiceURL", type="string").text = "http://127.0.0.1:18080/"
    ET.ElementTree(t).write(f, encoding="unicode")
PY

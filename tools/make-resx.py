#!/usr/bin/env python3
"""Writes the .resx beside each form or control that reads resources, holding the names its
designer code reads: blank placeholder images (a white PNG as System.Drawing.Bitmap, a white
icon as System.Drawing.Icon). ImageStream entries are left out (Mono cannot write them).
Usage: python3 tools/make-resx.py PART_FOLDER...   (an existing .resx is left as it is)"""
import base64, os, re, sys

PNG = base64.b64decode(
    "iVBORw0KGgoAAAANSUhEUgAAAAEAAAABAQAAAAA3bvkkAAAACklEQVQI12NoAAAAggCB3UNq9AAAAABJRU5ErkJggg==")
HERE = os.path.dirname(os.path.abspath(__file__))
ICO = open(os.path.join(HERE, "white.ico"), "rb").read()
HEAD = """<?xml version="1.0" encoding="utf-8"?>
<root>
  <resheader name="resmimetype"><value>text/microsoft-resx</value></resheader>
  <resheader name="version"><value>2.0</value></resheader>
  <resheader name="reader"><value>System.Resources.ResXResourceReader, System.Windows.Forms, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089</value></resheader>
  <resheader name="writer"><value>System.Resources.ResXResourceWriter, System.Windows.Forms, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089</value></resheader>
"""
GET = re.compile(r'resources\.GetObject\("([^"]+)"\)\)?(?:\s*,\s*([A-Za-z.]+))?')

def entry(name, kind):
    if kind.endswith("ImageListStreamer") or name.endswith(".ImageStream"):
        return ""
    if kind.endswith("Icon"):
        t, data = "System.Drawing.Icon, System.Drawing", ICO
    else:
        t, data = "System.Drawing.Bitmap, System.Drawing", PNG
    return ('  <data name="%s" type="%s" mimetype="application/x-microsoft.net.object.bytearray.base64">\n'
            '    <value>%s</value>\n  </data>\n' % (name, t, base64.b64encode(data).decode()))

for part in sys.argv[1:]:
    for dirpath, _, files in os.walk(part):
        for f in files:
            if not f.lower().endswith(".vb"):
                continue
            text = open(os.path.join(dirpath, f), encoding="utf-8-sig", errors="replace").read()
            m = re.search(r"(?:Component)?ResourceManager\(GetType\((\w+)\)\)", text)
            if not m:
                continue
            base = f.split(".")[0]
            target = os.path.join(dirpath, base + ".resx")
            if os.path.exists(target):
                continue
            names = {}
            for n, k in GET.findall(text):
                names.setdefault(n, k or "")
            with open(target, "w", encoding="utf-8") as out:
                out.write(HEAD + "".join(entry(n, k) for n, k in names.items()) + "</root>\n")
            print(target, len(names))

#!/usr/bin/env python3
# Writes the blank placeholder .resx beside each GarroNex form whose designer code reads
# resources.GetObject("key") through ComponentResourceManager(typeof(X)): every key it reads,
# with a blank value of the type it casts to (transparent PNG bitmap, transparent icon, or null
# for a stand-in type that has no stored form). A key given as a hidden string (A.W.A(n)) gets no
# entry: its lookup answers null. Run from the repository root.
import base64, glob, os, re, struct, zlib

def png(n):
    def chunk(t, d): return struct.pack('>I', len(d)) + t + d + struct.pack('>I', zlib.crc32(t + d) & 0xffffffff)
    raw = (b'\x00' + b'\x00' * 4 * n) * n
    return b'\x89PNG\r\n\x1a\n' + chunk(b'IHDR', struct.pack('>IIBBBBB', n, n, 8, 6, 0, 0, 0)) + chunk(b'IDAT', zlib.compress(raw, 9)) + chunk(b'IEND', b'')

def ico(n):
    mask = ((n + 31) // 32) * 4 * n
    img = struct.pack('<IiiHHIIiiII', 40, n, 2 * n, 1, 32, 0, 4 * n * n + mask, 0, 0, 0, 0) + b'\x00' * (4 * n * n) + b'\xff' * mask
    return struct.pack('<HHH', 0, 1, 1) + struct.pack('<BBBBHHII', n, n, 0, 0, 1, 32, len(img), 22) + img

def data(key, cast):
    size = 32 if '32' in key else 16
    if cast == 'System.Drawing.Icon':
        t, v = 'System.Drawing.Icon, System.Drawing', ico(16)
    elif cast in ('System.Drawing.Image', 'object', None):
        t, v = 'System.Drawing.Bitmap, System.Drawing', png(size)
    elif cast == 'DevExpress.Utils.ImageCollectionStreamer':
        return '  <data name="%s" type="System.Resources.ResXNullRef, System.Windows.Forms">\n    <value />\n  </data>\n' % key
    else:
        raise SystemExit('no blank value for %s (%s)' % (key, cast))
    return ('  <data name="%s" type="%s" mimetype="application/x-microsoft.net.object.bytearray.base64">\n'
            '    <value>%s</value>\n  </data>\n') % (key, t, base64.b64encode(v).decode())

HEAD = '''<?xml version="1.0" encoding="utf-8"?>
<!-- Blank placeholders for the form's missing resources (written by scripts/gen-blank-resx.py). -->
<root>
  <resheader name="resmimetype"><value>text/microsoft-resx</value></resheader>
  <resheader name="version"><value>2.0</value></resheader>
  <resheader name="reader"><value>System.Resources.ResXResourceReader, System.Windows.Forms, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089</value></resheader>
  <resheader name="writer"><value>System.Resources.ResXResourceWriter, System.Windows.Forms, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089</value></resheader>
'''
for f in sorted(glob.glob('GarroNex/src/*.cs')):
    s = open(f, encoding='utf-8-sig', errors='replace').read()
    if not re.search(r'ComponentResourceManager\(typeof\(', s): continue
    keys = {}
    for m in re.finditer(r'(?:\(\(([\w.]+)\)\()?resources\.GetObject\("([^"]+)"\)', s):
        keys.setdefault(m.group(2), m.group(1))
    if 'resources.GetObject(' not in s: continue
    out = re.sub(r'(\.Designer)?\.cs$', '.resx', f)
    with open(out, 'w') as w:
        w.write(HEAD + ''.join(data(k, c) for k, c in keys.items()) + '</root>\n')
    print(out, len(keys))

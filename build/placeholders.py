#!/usr/bin/env python3
"""Placeholder resources: no image or .resx came with the first commit.
For every Resources.Designer.vb and every designer ComponentResourceManager, writes a .resx beside it
with a blank entry of the kind the code reads (Bitmap sized as its name says, 16x16 Icon, empty
Byte() unless a real one ships beside it), and lists it in the owning project with the manifest name the code asks for.
Run from the repository root after adding a resource name: python3 build/placeholders.py"""
import base64, glob, os, re, struct, zlib

MARK = '  <!-- Placeholder resources: written by build/placeholders.py. -->'
HEAD = '''<?xml version="1.0" encoding="utf-8"?>
<root>
  <resheader name="resmimetype"><value>text/microsoft-resx</value></resheader>
  <resheader name="version"><value>2.0</value></resheader>
  <resheader name="reader"><value>System.Resources.ResXResourceReader, System.Windows.Forms, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089</value></resheader>
  <resheader name="writer"><value>System.Resources.ResXResourceWriter, System.Windows.Forms, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089</value></resheader>
'''

def png(n):
    def chunk(t, d): return struct.pack('>I', len(d)) + t + d + struct.pack('>I', zlib.crc32(t + d) & 0xffffffff)
    raw = b''.join(b'\0' + b'\0' * (n * 4) for _ in range(n))
    return b'\x89PNG\r\n\x1a\n' + chunk(b'IHDR', struct.pack('>IIBBBBB', n, n, 8, 6, 0, 0, 0)) + chunk(b'IDAT', zlib.compress(raw)) + chunk(b'IEND', b'')

def ico(n=16, cursor=False):
    bmp = struct.pack('<IiiHHIIiiII', 40, n, 2 * n, 1, 32, 0, 0, 0, 0, 0, 0) + b'\0' * (n * n * 4) + b'\0' * (n * 4)
    head = struct.pack('<HHH', 0, 2 if cursor else 1, 1)
    entry = struct.pack('<BBBBHHII', n, n, 0, 0, 0 if cursor else 1, 0 if cursor else 32, len(bmp), 22)
    return head + entry + bmp

def size(name):
    for pat in (r'(\d+)x\d+$', r'_x?(\d+)(?:_\d+)?$', r'[a-z](\d\d)\d?$'):
        m = re.search(pat, name, re.I)
        if m and int(m.group(1)) in (11, 12, 16, 19, 21, 22, 24, 31, 32, 41, 48, 78, 80, 256):
            return int(m.group(1))
    return 16

def entry(name, kind):
    if kind == 'Icon':
        return f'  <data name="{name}" type="System.Drawing.Icon, System.Drawing" mimetype="application/x-microsoft.net.object.bytearray.base64"><value>{base64.b64encode(ico()).decode()}</value></data>\n'
    if kind == 'Byte()':
        f = 'cursor.cur' if 'Cursor' in name else 'empty.bin'
        return f'  <data name="{name}" type="System.Resources.ResXFileRef, System.Windows.Forms"><value>{f};System.Byte[], mscorlib</value></data>\n'
    return f'  <data name="{name}" type="System.Drawing.Bitmap, System.Drawing" mimetype="application/x-microsoft.net.object.bytearray.base64"><value>{base64.b64encode(png(size(name))).decode()}</value></data>\n'

def project_of(path):
    d = os.path.dirname(path)
    while d and d != '.':
        ps = glob.glob(os.path.join(d, '*.vbproj')) + glob.glob(os.path.join(d, '*.csproj'))
        if ps: return ps[0]
        d = os.path.dirname(d)

def owner(path, projects):
    """The built project whose files include path (a folder may be taken by another folder's project)."""
    for p in projects:
        s = open(p).read()
        for inc in re.findall(r'<Compile Include="([^"]+)/\*\*/\*\.vb"', s):
            if os.path.realpath(path).startswith(os.path.realpath(os.path.join(os.path.dirname(p), inc)) + os.sep):
                return p
    return project_of(path)

def main():
    os.chdir(os.path.dirname(os.path.dirname(os.path.abspath(__file__))))
    here = os.path.abspath('build')
    projects = [l.split('"')[5].replace('\\', '/') for l in open('DALDATOR.sln') if l.startswith('Project(') and 'proj"' in l]
    found = {}  # project -> [(resx, logical name)]
    for f in sorted(glob.glob('*/src/**/Resources.Designer.vb', recursive=True) + glob.glob('*/src/**/Resources.Designer.cs', recursive=True)):
        s = open(f, encoding='utf-8-sig', errors='replace').read()
        base = re.search(r'ResourceManager\("([^"]+)"', s).group(1)
        names = re.findall(r'Property (\w+)\(\) As (?:Global\.)?System\.(?:Drawing\.)?(Bitmap|Icon|Byte\(\))', s)
        names += [(n, {'Bitmap': 'Bitmap', 'Icon': 'Icon', 'byte[]': 'Byte()'}[k]) for k, n in
                  re.findall(r'internal static (?:global::)?(?:System\.Drawing\.)?(Bitmap|Icon|byte\[\]) (\w+)', s)]
        write(f, names, base, found, projects, here)
    for f in sorted(glob.glob('*/src/**/*.[Dd]esigner.vb', recursive=True)):
        s = open(f, encoding='utf-8-sig', errors='replace').read()
        m = re.search(r'ComponentResourceManager\(GetType\((\w+)\)\)', s)
        if not m: continue
        proj = owner(f, projects)
        if proj not in projects: continue
        rn = re.search(r'<RootNamespace>([^<]*)<', open(proj).read()).group(1)
        ns = [n for n in re.findall(r'^\s*Namespace ([\w.]+)', s, re.M)]
        full = '.'.join([x for x in [rn] + ns if x] + [m.group(1)])
        names = [(n, 'Icon' if n.endswith('Icon') else 'Bitmap') for n in re.findall(r'resources\.GetObject\("([^"]+)"\)', s)]
        write(f, names, full, found, projects, here)
    for proj in projects:
        s = open(proj).read()
        if MARK in s:
            i = s.index(MARK); j = s.index('  </ItemGroup>\n', i) + len('  </ItemGroup>\n'); s = s[:i] + s[j:]
        if proj in found:
            items = ''.join(f'    <EmbeddedResource Update="{os.path.relpath(r, os.path.dirname(proj))}" LogicalName="{n}.resources" WithCulture="false" />\n' for r, n in found[proj])
            items += ''.join(f'    <EmbeddedResource Include="{os.path.relpath(r, os.path.dirname(proj))}" LogicalName="{n}.resources" WithCulture="false" />\n' for r, n in found[proj] if not inside(r, proj))
            s = s.replace('</Project>', MARK + '\n  <ItemGroup>\n' + items + '  </ItemGroup>\n</Project>')
        open(proj, 'w').write(s)

def inside(path, proj):
    return os.path.realpath(path).startswith(os.path.realpath(os.path.dirname(proj)) + os.sep)

def shipped(resx, name):
    """A data file a job needs ships beside the .resx as <name>.<ext> (e.g. 019's empty.cfg): it replaces the blank."""
    f = [os.path.basename(p) for p in glob.glob(os.path.join(os.path.dirname(resx), name + '.*'))]
    return f[0] if f else None

def write(f, names, logical, found, projects, here):
    proj = owner(f, projects)
    if proj not in projects: return
    resx = re.sub(r'\.[Dd]esigner\.(vb|cs)$', '.resx', f)
    rel = os.path.relpath(here, os.path.dirname(resx))
    body = ''.join(entry(n, k).replace('>cursor.cur;', f'>{rel}/cursor.cur;').replace('>empty.bin;', f'>{shipped(resx, n) or rel + "/empty.bin"};') for n, k in dict(names).items())
    open(resx, 'w').write(HEAD + body + '</root>\n')
    found.setdefault(proj, []).append((resx, logical))

if __name__ == '__main__':
    main()

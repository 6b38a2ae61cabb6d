#!/usr/bin/env python3
"""Stand-in for a UPP pyrometer (the device 025's DaldatorDevice talks to).

It answers the UPP requests of the code - address (2 chars) + command (2 chars) [+ value] + CR,
reply + CR, "ok"/"no" for uploads, "<cmd>?" for a value range - and keeps its parameters in
memory, so an upload changes the next read. The temperature "ms" drifts around the set value.

  --tcp PORT     serve TCP on 127.0.0.1:PORT (the data port of a network adapter), with the
                 adapter's "$" commands ($BR, $TI, $DP, $IF)
  --udp          answer the network discovery (UDP 6601, reply to the sender's port 6600),
                 only to senders on 127.0.0.0/8, so nothing leaves the machine; on loopback the
                 "broadcast" to 127.0.0.255 reaches only the stand-in that bound 6601 last
  --pty LINK     serve a serial pty and symlink LINK to it (Mono lists /dev/ttyUSB*; run the
                 program with LD_PRELOAD=stubs/upp/ptyshim.so so Mono can open the pty)
  --address AA   device address (default 00); 99 is answered as well (the broadcast address)
  --pi6000       be a PI6000 controller (address 99) with this pyrometer behind it at address 01:
                 ve/vs/fh/pa, Xe (17 chars: run flag, setpoint, Ymax*10, Ti/10ms, Kp*10, hex) and
                 Ym (Ycur*10, temperature*10, hex) as the controller heats towards its setpoint
  --series600    be a Series 600 sensor instead: bare commands without address (R0, R1, OC, GC,
                 FC, ZC, re, IX, C0, FR), 8 hex characters, an upload echoes the value it took
"""
import argparse, os, pty, random, socket, threading, time, tty

# name: [value, width, (min, max) or None]  - widths and codings as the UPP classes read them
PARAMS = {
    've': ['250623', 6, None],            # device ID 25, 06/2023
    'sn': ['12345', 5, None],
    'bn': ['0001E240', 8, None],          # article number, hex
    'na': ['STANDIN UPP', 0, None],       # free text
    'bz': ['LABEL', 0, None],
    'vs': ['01.02.03 12.21', 0, None],    # firmware 1.2.3, 12.21
    'sc': ['1000000000000', 13, None],    # one output, no options, hardware variant 0
    'oc': ['00', 2, None],                # no sub sensors
    'ga': ['00', 2, (0, 97)],
    'br': ['4', 1, (0, 4)],               # index into 1200..19200
    'fh': ['0', 1, (0, 1)],               # 0 = degC, 1 = degF
    'ms': ['08000', 5, None],             # tenths of degC, measured
    'rw': ['012345', 6, None],
    'gt': ['025', 3, None],
    'gs': ['000250', 6, None],
    'mb': ['012C0BB8', 8, None],          # total range 300..3000, hex min then max
    'me': ['012C0BB8', 8, None],          # sub range, uploadable inside mb (as me or m1)
    'em': ['100', 3, (10, 100)],          # emissivity in percent
    'et': ['100', 3, (10, 100)],
    'ez': ['00', 2, (0, 10)],             # t90 index
    'lz': ['00', 2, (0, 10)],
    'of': ['0', 1, (0, 1)],
    'rp': ['0', 1, (0, 1)],
    'ob': ['0', 1, (0, 2)],
    'ro': ['0', 1, (0, 3)],
    'lk': ['0', 1, (0, 2)],
    'in': ['1', 1, (1, 2)],
    'ut': ['0000', 4, (0, 9999)],
    'as': ['0', 1, (0, 3)],
    'ax': ['012C0BB8', 8, None],
    'la': ['0', 1, (0, 1)],               # aiming light
    'R0': ['00000000', 8, None],          # Series 600 sensor discovery: no reply wanted from a UPP
}
S600 = {'R0': '0001A2B3', 'R1': '0001A2B4', 'OC': '00000000', 'GC': '00010000', 'FC': '00000000',
        'ZC': '00000000', 're': '00000000', 'IX': '00000000', 'C0': '00000000', 'FR': '00000000'}
ETH = {'$BR': ['2', 1, (0, 4)], '$TI': ['00100', 5, (0, 60000)], '$DP': ['02001', 5, (1, 65535)], '$IF': ['0', 1, (0, 1)]}


class Device:
    def __init__(self, address, series600=False, pi6000=False):
        self.address = '01' if pi6000 else address
        self.series600 = dict(S600) if series600 else None
        self.pi = {'Xe': '0' + '01F4' + '03E8' + '0032' + '000A', 'temp': 250.0, 't': time.time()} if pi6000 else None
        self.params = {k: list(v) for k, v in PARAMS.items()}
        self.eth = {k: list(v) for k, v in ETH.items()}
        self.lock = threading.Lock()

    def _measure(self):
        base = int(self.params['ms'][0])
        return '%05d' % max(0, min(99999, base + random.randint(-20, 20)))

    def _upload(self, entry, value):
        _, width, rng = entry
        if entry[0] is None or rng is None and width:
            return 'no'
        if rng is not None:
            if not value.isdigit() or not rng[0] <= int(value) <= rng[1]:
                return 'no'
            value = value.zfill(width) if width else value
        entry[0] = value
        return 'ok'

    def _range(self, entry):
        _, width, rng = entry
        if rng is None:
            return 'no'
        return ('%0*d%0*d' % (width, rng[0], width, rng[1])) if width else 'no'

    def _pi6000(self, req):
        pi = self.pi
        run, setpoint = pi['Xe'][0] == '1', int(pi['Xe'][1:5], 16)
        now = time.time()
        target = setpoint * 10.0 if run else 250.0   # tenths of degC: heats to the setpoint, cools to 25.0
        pi['temp'] += (target - pi['temp']) * min(1.0, (now - pi['t']) / 5.0)
        pi['t'] = now
        cmd, rest = req[:2], req[2:]
        if cmd == 've':
            return '810623'
        if cmd == 'vs':
            return '01.00.00 01.24'
        if cmd == 'fh':
            return 'ok'
        if cmd == 'pa':
            return self.address
        if cmd == 'Xe':
            if not rest:
                return pi['Xe']
            if rest == '0':
                pi['Xe'] = '0' + pi['Xe'][1:]
                return 'ok'
            if len(rest) == 17 and rest[0] in '01' and all(c in '0123456789ABCDEFabcdef' for c in rest[1:]):
                pi['Xe'] = rest.upper()
                return 'ok'
            return 'no'
        if cmd == 'Ym':
            ymax = int(pi['Xe'][5:9], 16)
            ycur = min(ymax, max(0, int((target - pi['temp']) * 2))) if run else 0
            return '%04X%04X' % (ycur, int(pi['temp']))
        return 'no'

    def answer(self, line):
        """One request without its CR; returns the reply without CR, or None for no reply."""
        with self.lock:
            if self.series600 is not None:
                cmd, rest = line[:2], line[2:]
                if cmd not in self.series600:
                    return None
                if rest:
                    self.series600[cmd] = rest
                return self.series600[cmd]
            if self.pi is not None and line[:2] == '99':
                return self._pi6000(line[2:])
            if line[:3] in self.eth:
                cmd, rest = line[:3], line[3:]
                return self._range(self.eth[cmd]) if rest == '?' else (self._upload(self.eth[cmd], rest) if rest else self.eth[cmd][0])
            if len(line) < 4 or line[:2] not in (self.address, '99'):
                return None
            cmd, rest = line[2:4], line[4:]
            if cmd == 'ms' and not rest:
                return self._measure()
            if cmd == 'ga' and rest and rest != '?':
                r = self._upload(self.params['ga'], rest)
                if r == 'ok':
                    self.address = self.params['ga'][0]
                return r
            if cmd in ('me', 'm1') and rest and rest != '?':   # m1: the sub range upload (read back as me)
                lo, hi, tlo, thi = int(rest[:4], 16), int(rest[4:8], 16), int(self.params['mb'][0][:4], 16), int(self.params['mb'][0][4:], 16)
                if len(rest) != 8 or not tlo <= lo < hi <= thi:
                    return 'no'
                self.params['me'][0] = rest.upper()
                return 'ok'
            if cmd not in self.params:
                return 'no'
            entry = self.params[cmd]
            if rest == '?':
                return self._range(entry)
            if rest:
                return self._upload(entry, rest)
            return entry[0]


def serve_stream(dev, read, write):
    buf = ''
    while True:
        data = read()
        if not data:
            return
        buf += data.decode('ascii', 'replace')
        while '\r' in buf:
            line, buf = buf.split('\r', 1)
            reply = dev.answer(line.strip('\n'))
            if reply is not None:
                # a device answers after it has read the request and sent the reply at 19200 baud
                time.sleep(0.002 + (len(line) + len(reply) + 2) * 10 / 19200)
                write((reply + '\r').encode('ascii'))


def serve_tcp(dev, srv):
    while True:
        conn, _ = srv.accept()
        threading.Thread(target=serve_stream, args=(dev, lambda c=conn: c.recv(512), conn.sendall), daemon=True).start()


def serve_udp(s, tcp_port):
    """Discovery reply in the fixed columns EtSearch reads (1-based): MAC 1-17, IP 19-33,
    TCP port 35-39, mask 41-55, gateway 57-71, name 73-88, version 90-103, serial 105-109,
    Ethernet-module version 111-124."""
    fields = [('00:11:22:33:44:55', 17), ('127.0.0.1', 15), (str(tcp_port), 5), ('255.0.0.0', 15), ('127.0.0.1', 15),
              ('STANDIN UPP', 16), ('01.02.03 12.21', 14), ('12345', 5), ('01.00.00 01.24', 14)]
    reply = ' '.join(v.ljust(w)[:w] for v, w in fields)
    while True:
        data, (host, _) = s.recvfrom(1024)
        if host.startswith('127.') and b'DALDATOR_Pyro?' in data:
            s.sendto(reply.encode('ascii'), (host, 6600))


def serve_pty(dev, link):
    master, slave = pty.openpty()
    tty.setraw(slave)
    name = os.ttyname(slave)
    if os.path.lexists(link):
        os.remove(link)
    os.symlink(name, link)
    print('pty %s -> %s' % (link, name), flush=True)
    serve_stream(dev, lambda: os.read(master, 512), lambda b: os.write(master, b))


def main():
    ap = argparse.ArgumentParser(description=__doc__, formatter_class=argparse.RawDescriptionHelpFormatter)
    ap.add_argument('--tcp', type=int)
    ap.add_argument('--udp', action='store_true')
    ap.add_argument('--pty')
    ap.add_argument('--address', default='00')
    ap.add_argument('--series600', action='store_true')
    ap.add_argument('--pi6000', action='store_true')
    a = ap.parse_args()
    dev = Device(a.address, a.series600, a.pi6000)
    if a.tcp:
        srv = socket.socket(socket.AF_INET, socket.SOCK_STREAM)
        srv.setsockopt(socket.SOL_SOCKET, socket.SO_REUSEADDR, 1)
        srv.bind(('127.0.0.1', a.tcp))
        srv.listen(5)
        threading.Thread(target=serve_tcp, args=(dev, srv), daemon=True).start()
    if a.udp:
        u = socket.socket(socket.AF_INET, socket.SOCK_DGRAM)
        u.setsockopt(socket.SOL_SOCKET, socket.SO_REUSEADDR, 1)
        u.bind(('0.0.0.0', 6601))
        threading.Thread(target=serve_udp, args=(u, a.tcp or 2000), daemon=True).start()
    if a.pty:
        threading.Thread(target=serve_pty, args=(dev, a.pty), daemon=True).start()
    print('UPP stand-in ready', flush=True)
    while True:
        time.sleep(3600)


if __name__ == '__main__':
    main()

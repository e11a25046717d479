#!/usr/bin/python3
# A stand-in for a Modbus TCP device (PowerMeterWrapperLib, VR18WrapperLib): answers function codes 3 and 4,
# each reply in one write, from the register map of MODEL with values that change over time.
# Other function codes get exception 1. Prints "listening ADDRESS:PORT" once bound.
# Usage: modbus_device.py powermeter|vr18 ADDRESS[:PORT]   (PORT 502 by default)
import math, signal, socket, socketserver, struct, sys, threading, time

model, address = sys.argv[1], sys.argv[2]
host, _, port = address.partition(":")
start = time.monotonic()


def words_f32_low_first(values):
    out = []
    for v in values:
        lo, hi = struct.unpack("<HH", struct.pack("<f", v))
        out += [lo, hi]
    return out


def powermeter(secs):
    """Input registers from 0x100A: 36 float32 in VARS_POWERMETER order, low word first."""
    v = [230 + 3 * math.sin(secs / 5 + i * 2) for i in range(3)]
    vll = [x * math.sqrt(3) for x in v]
    i_ = [10 + 2 * math.sin(secs / 7 + k) for k in range(3)]
    pf = [0.9, 0.85, 0.8]
    s = [v[k] * i_[k] for k in range(3)]
    p = [s[k] * pf[k] for k in range(3)]
    q = [s[k] * math.sin(math.acos(pf[k])) for k in range(3)]
    vals = (v + [sum(v) / 3] + vll + [sum(vll) / 3] + i_ + [sum(i_) / 3, abs(i_[0] - i_[1])]
            + [50 + 0.02 * math.sin(secs)] + p + [sum(p)] + q + [sum(q)] + s + [sum(s)]
            + pf + [sum(pf) / 3] + [0.0, 120.0, 240.0]
            + [a + math.degrees(math.acos(f)) for a, f in zip([0, 120, 240], pf)])
    return {0x100A: words_f32_low_first(vals)}


def vr18(secs):
    """Input registers: 0-35 raw values, 37-72 totalizers (high word first), 73-78 counters,
    79-84 digital words; holding registers: 2-37 decimals, 0x847 and 0xCE4 totalizer decimals."""
    n = int(secs)
    dp = [k % 3 for k in range(18)] + [1] * 18
    raw = [int(round((100 + 10 * k + 5 * math.sin(secs / 5 + k)) * 10 ** dp[k])) + 19999 for k in range(18)]
    raw += [int(round((-50 + k + math.sin(secs / 5)) * 10)) + 32768 for k in range(18)]
    tot = []
    for k in range(18):
        t = 70000 + 1000 * k + 10 * n
        tot += [t >> 16, t & 0xFFFF]
    counters = [(n + k) & 0xFFFF for k in range(6)]
    # Input 1 is word 0 bit 8 (always on), input 9 bit 0 (always off), input 10 bit 1 toggles.
    digital = [0x0100 | (0x0002 if n % 2 else 0), 0, 0, 0x8000, 0, 0]
    return ({0: raw, 37: tot + counters + digital},
            {2: dp, 0x847: [1] * 6, 0xCE4: [2] * 12})


def registers(func, ref, count):
    secs = time.monotonic() - start
    if model == "powermeter":
        blocks = powermeter(secs) if func == 4 else {}
    else:
        inputs, holding = vr18(secs)
        blocks = inputs if func == 4 else holding
    flat = {}
    for base, words in blocks.items():
        for i, w in enumerate(words):
            flat[base + i] = w & 0xFFFF
    return [flat.get(ref + i, 0) for i in range(count)]


class Handler(socketserver.BaseRequestHandler):
    def handle(self):
        sock = self.request
        while True:
            head = recv_exact(sock, 7)
            if head is None:
                return
            tid, _, length, unit = struct.unpack(">HHHB", head)
            pdu = recv_exact(sock, length - 1)
            if pdu is None:
                return
            func = pdu[0]
            if func in (3, 4) and len(pdu) >= 5:
                ref, count = struct.unpack(">HH", pdu[1:5])
                data = struct.pack(">%dH" % count, *registers(func, ref, count))
                body = bytes([unit, func, len(data)]) + data
            else:
                body = bytes([unit, func | 0x80, 1])
            sock.sendall(struct.pack(">HHH", tid, 0, len(body)) + body)


def recv_exact(sock, n):
    buf = b""
    while len(buf) < n:
        chunk = sock.recv(n - len(buf))
        if not chunk:
            return None
        buf += chunk
    return buf


class Server(socketserver.ThreadingTCPServer):
    allow_reuse_address = True
    daemon_threads = True


signal.signal(signal.SIGTERM, lambda *a: sys.exit(0))
server = Server((host, int(port or 502)), Handler)
print("listening %s:%s" % server.server_address, flush=True)
server.serve_forever()

#!/usr/bin/env python3
"""A stand-in for a network camera: serves a freshly drawn PNG frame on every GET, on 127.0.0.1.

Usage: webcam_server.py PORT [USER PASSWORD]   (with USER/PASSWORD, HTTP Basic authentication is required)
"""
import base64, struct, sys, time, zlib
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer

W, H = 320, 240
frame_count = 0


def png(width, height, rows):
    def chunk(kind, data):
        return struct.pack(">I", len(data)) + kind + data + struct.pack(">I", zlib.crc32(kind + data))
    raw = b"".join(b"\x00" + row for row in rows)
    return (b"\x89PNG\r\n\x1a\n" + chunk(b"IHDR", struct.pack(">IIBBBBB", width, height, 8, 2, 0, 0, 0))
            + chunk(b"IDAT", zlib.compress(raw)) + chunk(b"IEND", b""))


def draw(n):
    """A colour gradient with a white square that moves one step per frame, and n in binary along the top."""
    sx, sy = (n * 8) % (W - 40), (n * 5) % (H - 40)
    rows = []
    for y in range(H):
        row = bytearray()
        for x in range(W):
            if sx <= x < sx + 40 and sy <= y < sy + 40:
                row += b"\xff\xff\xff"
            elif y < 8 and x < 32 * 8:
                row += b"\xff\xff\x00" if (n >> (31 - x // 8)) & 1 else b"\x00\x00\x00"
            else:
                row += bytes(((x + n * 4) % 256, (y * 255) // H, (n * 16) % 256))
        rows.append(bytes(row))
    return png(W, H, rows)


class Camera(BaseHTTPRequestHandler):
    auth = None

    def do_GET(self):
        global frame_count
        if self.auth and self.headers.get("Authorization") != self.auth:
            self.send_response(401)
            self.send_header("WWW-Authenticate", 'Basic realm="camera"')
            self.send_header("Content-Length", "0")
            self.end_headers()
            return
        frame_count += 1
        body = draw(frame_count)
        self.send_response(200)
        self.send_header("Content-Type", "image/png")
        self.send_header("Content-Length", str(len(body)))
        self.send_header("Cache-Control", "no-cache")
        self.end_headers()
        self.wfile.write(body)

    def log_message(self, fmt, *args):
        sys.stderr.write("%s %s\n" % (time.strftime("%H:%M:%S"), fmt % args))


if __name__ == "__main__":
    if len(sys.argv) not in (2, 4):
        sys.exit(__doc__)
    if len(sys.argv) == 4:
        Camera.auth = "Basic " + base64.b64encode(("%s:%s" % (sys.argv[2], sys.argv[3])).encode()).decode()
    server = ThreadingHTTPServer(("127.0.0.1", int(sys.argv[1])), Camera)
    print("camera on http://127.0.0.1:%d/" % server.server_address[1], flush=True)
    server.serve_forever()

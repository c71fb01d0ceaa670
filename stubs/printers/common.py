"""Stand-in helpers shared by the printer stand-ins (Python 3 stdlib).

tls_context(): server TLS context with a self-signed certificate, made once with the openssl CLI
in a temporary folder. serve_http(ip, port, handler_cls, tls=False): a ThreadingHTTPServer on
ip:port served from a daemon thread; returns the server. blank_png(width, height): a white PNG of
a panel's size. log_handler(printer): GET /log shows printer.log as JSON, POST /log/clear empties it.
"""
import json
import os
import ssl
import struct
import subprocess
import tempfile
import threading
import zlib
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer

_cert = None


def tls_context():
    global _cert
    if _cert is None:
        folder = tempfile.mkdtemp(prefix="printer-stubs-")
        cert, key = os.path.join(folder, "cert.pem"), os.path.join(folder, "key.pem")
        subprocess.run(["openssl", "req", "-x509", "-newkey", "rsa:2048", "-nodes", "-days", "365",
                        "-subj", "/CN=printer-stand-in", "-keyout", key, "-out", cert],
                       check=True, stdout=subprocess.DEVNULL, stderr=subprocess.DEVNULL)
        _cert = (cert, key)
    context = ssl.SSLContext(ssl.PROTOCOL_TLS_SERVER)
    context.load_cert_chain(*_cert)
    return context


def serve_http(ip, port, handler_cls, tls=False):
    server = ThreadingHTTPServer((ip, port), handler_cls)
    server.daemon_threads = True
    if tls:
        # the handshake then runs in the request thread, not in the accept loop
        server.socket = tls_context().wrap_socket(server.socket, server_side=True, do_handshake_on_connect=False)
    threading.Thread(target=server.serve_forever, daemon=True).start()
    return server


def blank_png(width, height):
    """A white 24-bit PNG of the panel's size."""
    def chunk(kind, data):
        return struct.pack(">I", len(data)) + kind + data + struct.pack(">I", zlib.crc32(kind + data))
    raw = (b"\x00" + b"\xff" * (3 * width)) * height
    return (b"\x89PNG\r\n\x1a\n" + chunk(b"IHDR", struct.pack(">IIBBBBB", width, height, 8, 2, 0, 0, 0))
            + chunk(b"IDAT", zlib.compress(raw)) + chunk(b"IEND", b""))


def log_handler(printer):
    """GET /log: what reached the stand-in (printer.log, as JSON); POST /log/clear empties it."""
    class Handler(BaseHTTPRequestHandler):
        def log_message(self, *args):
            pass

        def send(self, body):
            self.send_response(200)
            self.send_header("Content-Type", "application/json")
            self.send_header("Content-Length", str(len(body)))
            self.end_headers()
            self.wfile.write(body)

        def do_GET(self):
            if self.path != "/log":
                return self.send_error(404)
            with printer.lock:
                self.send(json.dumps(printer.log).encode())

        def do_POST(self):
            if self.path != "/log/clear":
                return self.send_error(404)
            with printer.lock:
                printer.log.clear()
            self.send(b"[]")

    return Handler

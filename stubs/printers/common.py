"""Stand-in helpers shared by the printer stand-ins (Python 3 stdlib).

tls_context(): server TLS context with a self-signed certificate, made once with the openssl CLI
in a temporary folder. serve_http(ip, port, handler_cls, tls=False): a ThreadingHTTPServer on
ip:port served from a daemon thread; returns the server.
"""
import os
import ssl
import subprocess
import tempfile
import threading
from http.server import ThreadingHTTPServer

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

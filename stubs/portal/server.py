#!/usr/bin/env python3
"""Activation portal stand-in for the price viewer (a plain stand-in, not the portal).

Answers at the host of UrlWeb (point portal-activacion.example at 127.0.0.1 in /etc/hosts):
  GET /BuscarDatosCanal?login=X  sign-in service: a one-line JSON array with the user's
                                 id_usuario, nombre, mail, telefonocel (404 for an unknown login)
  GET /GuardarLicencia?...       licence server: always refuses, granting no licence ([])

    python3 stubs/portal/server.py [--port 80]
"""
import argparse
import json
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer
from urllib.parse import parse_qs, urlsplit

USERS = {
    'demo': {'id_usuario': 101, 'nombre': 'COMERCIAL DEMO C.A.', 'mail': 'demo@example.com',
             'telefonocel': '0414-5550101'},
    'bodega': {'id_usuario': 102, 'nombre': 'BODEGA EJEMPLO', 'mail': 'bodega@example.com',
               'telefonocel': '0424-5550102'},
}


class Handler(BaseHTTPRequestHandler):
    def do_GET(self):
        url = urlsplit(self.path)
        query = parse_qs(url.query)
        if url.path == '/BuscarDatosCanal':
            user = USERS.get(query.get('login', [''])[0].strip().lower())
            if not user:
                self.send_error(404)
                return
            answer = [user]
        elif url.path == '/GuardarLicencia':
            answer = []
        else:
            self.send_error(404)
            return
        body = (json.dumps(answer) + '\n').encode('utf-8')
        self.send_response(200)
        self.send_header('Content-Type', 'application/json; charset=utf-8')
        self.send_header('Content-Length', str(len(body)))
        self.end_headers()
        self.wfile.write(body)


def main():
    parser = argparse.ArgumentParser(description='activation portal stand-in')
    parser.add_argument('--host', default='127.0.0.1')
    parser.add_argument('--port', type=int, default=80)
    args = parser.parse_args()
    print('activation portal stand-in on %s:%d' % (args.host, args.port), flush=True)
    ThreadingHTTPServer((args.host, args.port), Handler).serve_forever()


if __name__ == '__main__':
    main()

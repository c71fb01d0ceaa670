"""Stand-in: Jedi printers (Omni, Windjammer, FourLine) for the panel viewer (Python 3 stdlib).

Per instance, on its own loopback address:
- 7627 HTTPS (self-signed cert, Basic challenge; user admin, password admin): a SOAP responder
  that answers on the OXPd test and UI configuration paths, /controlpanel (Omni) and
  /remoteuserinterface (Windjammer, FourLine). It replies in the request's SOAP version with
  <OpResponse> in the request's namespace; an operation the panel lacks gets a SOAP fault.
- 9222 HTTP (Omni only): GET /test/touch/tap and /test/touch/gesture.
- 161/udp SNMP v2c "public" (snmp.py + oids.py); a SET is recorded.
- 8099 HTTP: GET /log returns, as JSON, every press, swipe, key, typed text, wake and SNMP SET
  so far, e.g. [{"op": "PressScreen", "x": 10, "y": 20}, ...].
GetScreenCapture returns a blank PNG of the panel's size that the stand-in keeps.
"""
import base64
import threading
import xml.etree.ElementTree as ET
from http.server import BaseHTTPRequestHandler
from urllib.parse import parse_qs, urlsplit
from xml.sax.saxutils import escape

import common
import oids
import snmp

INSTANCES = [("127.0.0.11", "Omni"), ("127.0.0.12", "Windjammer"), ("127.0.0.13", "FourLine")]

USER, PASSWORD = "admin", "admin"

# variant: (panel width, height, look-and-feel, sysObjectID, model)
VARIANTS = {
    "Omni": (800, 480, "Omni", "1.3.6.1.4.1.11.2.3.9.1.2.201", "Jedi Omni MFP"),
    "Windjammer": (640, 240, "WJ2.6", "1.3.6.1.4.1.11.2.3.9.1.2.202", "Jedi Windjammer MFP"),
    "FourLine": (160, 64, "WJ4.0", "1.3.6.1.4.1.11.2.3.9.1.2.203", "Jedi FourLine Printer"),
}


def local(tag):
    return tag.rsplit("}", 1)[-1]


def text_of(op, name):
    for child in op:
        if local(child.tag) == name:
            return child.text or ""
    return None


class Printer:
    def __init__(self, ip, variant):
        width, height, self.look_and_feel, self.device_id, self.model = VARIANTS[variant]
        self.variant = variant
        self.image = common.blank_png(width, height)
        self.test_mode = 0
        self.log, self.lock = [], threading.Lock()

    def record(self, op, **values):
        with self.lock:
            self.log.append(dict(op=op, **values))

    def test_configuration(self):
        return '<R version="1.1"><ExecutionMode>3</ExecutionMode><TestMode>%d</TestMode></R>' % self.test_mode

    def services(self):
        """Last path segments of the SOAP services this panel has."""
        return {"TestService", "UIConfigurationService", "controlpanel" if self.variant == "Omni" else "remoteuserinterface"}

    def soap(self, service, name, ns, op):
        """Returns the inner XML of <nameResponse>, or raises KeyError for an unknown operation."""
        v = self.variant
        if service == "TestService":
            if name == "GetScreenCapture":
                return "<GetScreenCaptureResult>%s</GetScreenCaptureResult>" % base64.b64encode(self.image).decode()
            if name == "PressScreen" and v != "FourLine":
                self.record(name, x=int(text_of(op, "xCoordinate")), y=int(text_of(op, "yCoordinate")))
                return ""
            if name == "PressKey":
                self.record(name, key=text_of(op, "keyCode"))
                return ""
            if name == "GetTestConfiguration":
                # Mono's client reads payload in the common namespace, .NET Framework's in the operation's: both are sent.
                item = "<Configuration>%s</Configuration>" % escape(self.test_configuration())
                ns_common = ns.replace("/service/test/", "/common/")
                return '<payload xmlns="%s">%s</payload><payload>%s</payload>' % (ns_common, item, item)
            if name == "SetTestConfiguration":
                payload = next(e for e in op.iter() if local(e.tag) == "payload")
                config = ET.fromstring(payload[0].text)
                self.test_mode = int(next(e.text for e in config.iter() if local(e.tag) == "TestMode"))
                return ""
            if name == "EnableService":
                return ""
        elif service == "UIConfigurationService":
            if name == "GetUIProfile":
                return ("<GetUIProfileResult><buttonIconWidth>64</buttonIconWidth><buttonIconHeight>64</buttonIconHeight>"
                        "<isColor>true</isColor><lookAndFeel>%s</lookAndFeel></GetUIProfileResult>" % self.look_and_feel)
        elif service == "controlpanel":
            if name == "TypeOnPhysicalKeyboard":
                self.record("Type", text=text_of(op, "textToType"))
                return ""
            if name == "PressHardKey":
                self.record(name, key=text_of(op, "keyToPress"))
                return ""
            if name == "SignalUserActivity":
                self.record("Wake")
                return ""
        elif service == "remoteuserinterface":
            if name == "BringToFront":
                return ""
            if name == "Type":
                self.record(name, text=text_of(op, "textToType"))
                return ""
        raise KeyError(name)


def soap_handler(printer):
    class Handler(BaseHTTPRequestHandler):
        protocol_version = "HTTP/1.1"

        def log_message(self, *args):
            pass

        def reply(self, status, body=b"", content_type="text/plain", headers=()):
            self.send_response(status)
            for key, value in headers:
                self.send_header(key, value)
            self.send_header("Content-Type", content_type)
            self.send_header("Content-Length", str(len(body)))
            self.end_headers()
            self.wfile.write(body)

        def do_POST(self):
            request = self.rfile.read(int(self.headers.get("Content-Length", 0)))
            service = self.path.rsplit("/", 1)[-1]
            if service not in printer.services():
                self.reply(404, b"Not Found")
                return
            expected = "Basic " + base64.b64encode(("%s:%s" % (USER, PASSWORD)).encode()).decode()
            if self.headers.get("Authorization") != expected:
                self.reply(401, b"Unauthorized", headers=[("WWW-Authenticate", 'Basic realm="Jedi"')])
                return
            envelope = ET.fromstring(request)
            env_ns = envelope.tag[1:].split("}")[0]
            body = next(e for e in envelope if local(e.tag) == "Body")
            op = body[0]
            name, ns = local(op.tag), op.tag[1:].split("}")[0]
            content_type = self.headers.get("Content-Type", "text/xml").split(";")[0]
            try:
                inner = printer.soap(service, name, ns, op)
                status = 200
                content = '<%sResponse xmlns="%s">%s</%sResponse>' % (name, ns, inner, name)
            except KeyError:
                status = 500
                message = "Operation %s is not supported by %s." % (name, service)
                if env_ns.endswith("2003/05/soap-envelope"):
                    content = ('<s:Fault><s:Code><s:Value>s:Receiver</s:Value></s:Code><s:Reason>'
                               '<s:Text xml:lang="en">%s</s:Text></s:Reason></s:Fault>' % message)
                else:
                    content = "<s:Fault><faultcode>s:Server</faultcode><faultstring>%s</faultstring></s:Fault>" % message
            xml = '<s:Envelope xmlns:s="%s"><s:Body>%s</s:Body></s:Envelope>' % (env_ns, content)
            self.reply(status, xml.encode(), content_type + "; charset=utf-8")

    return Handler


def touch_handler(printer):
    class Handler(BaseHTTPRequestHandler):
        def log_message(self, *args):
            pass

        def do_GET(self):
            url = urlsplit(self.path)
            q = {k: int(v[0]) for k, v in parse_qs(url.query).items()}
            if url.path == "/test/touch/tap":
                printer.record("Tap", x=q["x"], y=q["y"])
            elif url.path == "/test/touch/gesture":
                printer.record("Swipe", start=[q["startx"], q["starty"]], end=[q["endx"], q["endy"]], duration=q["duration"])
            else:
                self.send_error(404)
                return
            self.send_response(200)
            self.send_header("Content-Length", "0")
            self.end_headers()

    return Handler


def start(ip, variant):
    printer = Printer(ip, variant)
    common.serve_http(ip, 7627, soap_handler(printer), tls=True)
    if variant == "Omni":
        common.serve_http(ip, 9222, touch_handler(printer))
    common.serve_http(ip, 8099, common.log_handler(printer))
    table = oids.device_table(printer.device_id, printer.model, "J%s01" % variant[0], "JEDI-%s" % ip.rsplit(".", 1)[1],
                              "2.7.%s" % ip.rsplit(".", 1)[1], "20240101")
    snmp.start_snmp(ip, table, on_set=lambda oid, value: printer.record("SnmpSet", oid=oid, value=value if isinstance(value, (int, str)) else value.decode()))
    return printer

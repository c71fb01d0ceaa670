"""Stand-in: Phoenix printers (Nova, MagicFrame) - the remote control panel SOAP service on the
fixed port 8296 and SNMP v1 (Python 3 stdlib).

SOAP 1.1, one POST per call; the operation is the body's wrapper element. Reply children take the
request children's namespace (Mono's WCF client reads them in urn:wsdisp; empty requests get that).
Each device keeps a blank 24-bit image of its panel's size (raw BGR rows, top first) and a virtual
keyboard with layouts the code switches (Nova: Shift and a footer button; MagicFrame: alpha1/123/@#$).
Touches, moves, button presses (with their SOAPAction) and typed characters are kept in a log:
GET http://<ip>:8099/log gives it as JSON, POST .../log/clear empties it.
"""
import base64
import json
import string
import threading
import xml.etree.ElementTree as ET
from http.server import BaseHTTPRequestHandler
from xml.sax.saxutils import escape, quoteattr

import common
import oids
import snmp

INSTANCES = [("127.0.0.41", "Nova"), ("127.0.0.42", "MagicFrame")]

SOAP = "http://schemas.xmlsoap.org/soap/envelope/"
WSDISP = "urn:wsdisp"
SOFT_KEYS = ["HOME", "HELP", "BACK", "CANCEL", "LEFT ARROW", "RIGHT ARROW"]
SYMBOLS = "@#$%&*()-_=+!?/\\:;'\"<>[]{}|~^`.,"

# per variant: size, physical buttons, keyboard layouts and the buttons that switch them
VARIANTS = {
    # two-panel keyboard: "Shift" on the letters, the footer button swaps letters and symbols
    "Nova": dict(size=(800, 480), physical=["HOME", "HELP"],
                 layouts={"abc": string.ascii_lowercase + " ", "ABC": string.ascii_uppercase + " ",
                          "sym": string.digits + SYMBOLS},
                 switches={"Shift": {"abc": "ABC"}, "footer_sym": {"abc": "sym", "ABC": "sym"}},
                 targets={"Shift": "abc", "footer_sym": "abc"},
                 shown={"abc": ["Shift", "footer_sym"], "ABC": ["Shift", "footer_sym"], "sym": ["footer_sym"]}),
    # three-panel keyboard: "alpha1" toggles lower/upper case, "123" digits, "@#$" (shown on 123) symbols
    "MagicFrame": dict(size=(480, 272), physical=["HOME", "BACK", "LEFT ARROW", "RIGHT ARROW"],
                       layouts={"abc": string.ascii_lowercase + " ", "ABC": string.ascii_uppercase + " ",
                                "123": string.digits + ".,-", "@#$": SYMBOLS},
                       switches={"alpha1": {"abc": "ABC"}, "123": {}, "@#$": {}},
                       targets={"alpha1": "abc", "123": "123", "@#$": "@#$"},
                       shown={"abc": ["alpha1", "123"], "ABC": ["alpha1", "123"], "123": ["alpha1", "@#$"],
                              "@#$": ["alpha1", "123"]}),
}


class Panel:
    def __init__(self, variant):
        self.spec = VARIANTS[variant]
        self.width, self.height = self.spec["size"]
        self.image = b"\xff" * (self.width * self.height * 3)  # blank (white)
        self.layout = "abc"
        self.log = []
        self.typed = ""
        self.lock = threading.Lock()

    def buttons(self):
        keys = list(self.spec["layouts"][self.layout]) + self.spec["shown"][self.layout]
        return "<b>" + "".join("<button text=%s>%s</button>" % (quoteattr(k), escape(k)) for k in keys) + "</b>"

    def press_virtual(self, name):
        if name in self.spec["shown"][self.layout]:
            # a switch goes to its next layout, or back to its target
            self.layout = self.spec["switches"][name].get(self.layout, self.spec["targets"][name])
            self.log.append({"op": "virtual", "button": name})
            return name
        if len(name) == 1 and name in self.spec["layouts"][self.layout]:
            self.typed += name
            self.log.append({"op": "type", "char": name})
            return name
        return ""

    def handle(self, op, args, action=""):
        """Returns (reply wrapper, [(child, text)]) or None for an unknown operation."""
        with self.lock:
            if op == "ScreenDeviceCapsRequest":
                return "ScreenDeviceCapsResponseType", [
                    ("graphical", "enabled"), ("color", "enabled"), ("ascii", "disabled"),
                    ("screenMemorySize", len(self.image)), ("vertRes", self.height), ("horzRes", self.width),
                    ("numLines", 0), ("numChars", 0), ("bpp", 24), ("numberOfScreens", 1),
                    ("touchEnabled", "enabled"), ("gestureEnabled", "enabled")]
            if op == "cpDevicePhysicalButtonCaps":
                physical = self.spec["physical"]
                return "cpPhysicalButtonCapsResponseType", [
                    ("numPhysicalButtons", len(physical)),
                    ("buttons", "<b>" + "".join("<button>%s</button>" % escape(b) for b in physical) + "</b>")]
            if op == "cpGetAvailableVirtualButtons":
                return "cpVirtualButtonsResponseType", [
                    ("numButtons", len(self.spec["layouts"][self.layout]) + len(self.spec["shown"][self.layout])),
                    ("buttons", self.buttons())]
            if op == "ScreenDeviceRetrieveImageRequest":
                return "ScreenDeviceRetrieveImageRequestResponse", [("image", base64.b64encode(self.image).decode())]
            if op == "ScreenDeviceTouchScreen":
                x, y = int(args.get("x", 0)), int(args.get("y", 0))
                self.log.append({"op": "touch", "x": x, "y": y})
                return "ScreenDeviceTouchResponseType", [("x", x), ("y", y), ("result", 1)]
            if op == "ScreenDeviceMoveScreen":
                dx, dy = int(args.get("distance-x", 0)), int(args.get("distance-y", 0))
                self.log.append({"op": "move", "dx": dx, "dy": dy})
                return "ScreenDeviceMoveResponseType", [("distance-x", dx), ("distance-y", dy), ("result", 1)]
            if op == "cpPressVirtualButton":
                name = self.press_virtual(args.get("buttonName") or "")
                return "cpDevicePressButtonResponseType", [("buttonName", name), ("delay", 0)]
            if op == "cpDevicePressButton":
                name = args.get("buttonName") or ""
                known = name in SOFT_KEYS or name in self.spec["physical"]
                if known:
                    self.log.append({"op": "press", "button": name, "action": action})
                return "cpDevicePressButtonResponseType", [("buttonName", name if known else ""),
                                                           ("delay", int(args.get("delay") or 0))]
        return None


def _handler(panel):
    class Handler(BaseHTTPRequestHandler):
        def log_message(self, *a):
            pass

        def _send(self, status, ctype, body):
            self.send_response(status)
            self.send_header("Content-Type", ctype)
            self.send_header("Content-Length", str(len(body)))
            self.end_headers()
            self.wfile.write(body)

        def do_GET(self):
            if self.path == "/log" and self.server.server_port == 8099:
                with panel.lock:
                    body = json.dumps({"log": panel.log, "typed": panel.typed}).encode()
                return self._send(200, "application/json", body)
            self._send(404, "text/plain", b"not found")

        def do_POST(self):
            data = self.rfile.read(int(self.headers.get("Content-Length") or 0))
            if self.server.server_port != 8296:
                if self.path == "/log/clear":
                    with panel.lock:
                        panel.log.clear()
                        panel.typed = ""
                        panel.layout = "abc"
                    return self._send(200, "application/json", b"{}")
                return self._send(404, "text/plain", b"not found")
            body = ET.fromstring(data).find("{%s}Body" % SOAP)
            wrapper = body[0]
            op = wrapper.tag.split("}")[-1]
            namespace = WSDISP
            args = {}
            for child in wrapper:
                namespace = child.tag[1:].split("}")[0] if child.tag.startswith("{") else ""
                args[child.tag.split("}")[-1]] = child.text
            reply = panel.handle(op, args, (self.headers.get("SOAPAction") or "").strip('"'))
            if reply is None:
                content = ("<s:Fault><faultcode>s:Client</faultcode><faultstring>Unknown operation %s"
                           "</faultstring></s:Fault>" % escape(op))
                status = 500
            else:
                name, children = reply
                xmlns = ' xmlns="%s"' % namespace
                content = '<%s xmlns="%s">%s</%s>' % (name, WSDISP, "".join(
                    "<%s%s>%s</%s>" % (k, xmlns, escape(str(v)), k) for k, v in children), name)
                status = 200
            envelope = '<s:Envelope xmlns:s="%s"><s:Body>%s</s:Body></s:Envelope>' % (SOAP, content)
            self._send(status, "text/xml; charset=utf-8", envelope.encode())

    return Handler


def snmp_table(ip, variant):
    n = ip.split(".")[-1]
    # device id: in no Oz list, and no Sirius/Dune ending
    return oids.device_table("1.3.6.1.4.1.32473.2." + n, "Phoenix %s stand-in" % variant, "PX-" + n,
                             "PXSN%s0001" % n, "PX.1.2.3", "20240115")


def start(ip, variant):
    panel = Panel(variant)
    handler = _handler(panel)
    common.serve_http(ip, 8296, handler)
    common.serve_http(ip, 8099, handler)
    snmp.start_snmp(ip, snmp_table(ip, variant))
    return panel

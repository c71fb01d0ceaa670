"""Stand-in: Sirius printers (UIv2, UIv3) for the panel viewer (Python 3 stdlib).

Per instance, on its own loopback address:
- 443 HTTPS (self-signed cert, Basic challenge; user admin, password admin): the LEDM REST/XML
  resources the code calls - GET /UIConfig/UIAttributes (userInterfaceId UIV2 or UIV3),
  /TestService/TestServiceManifest.xml (UIv3 lists ScreenInfoV2), GET/PUT /TestService/Config
  (UIv2 starts with the test service disabled: /TestService/UI/* then answer 403 until it is
  enabled), /TestService/UI/ScreenInfo[/V2], /TestService/UI/ScreenCapture (a blank PNG of the panel's size
  that the stand-in keeps); POST /TestService/UI/ScreenPress and /KeyPress, PUT
  /TestService/UI/ScreenInfo (widget action) and /ProductActions/PowerCycle, each recorded.
- 161/udp SNMP v1 "public" (snmp.py + oids.py): device id ending .46 (UIv2) or .124 (UIv3);
  a SET is recorded.
- 8099 HTTP: GET /log returns, as JSON, every press, key, widget action, screen info read (the
  viewer's wake), test service switch, reboot and SNMP SET so far, e.g. [{"op": "PressScreen", "x": 10, "y": 20}, ...]; POST /log/clear empties it.
"""
import base64
import threading
import xml.etree.ElementTree as ET
from http.server import BaseHTTPRequestHandler

import common
import oids
import snmp

INSTANCES = [("127.0.0.21", "UIV2"), ("127.0.0.22", "UIV3")]

USER, PASSWORD = "admin", "admin"
NS_TEST = "http://www.hp.com/schemas/imaging/con/ledm/testservice/2011/11/28"
NS_UI = "http://www.hp.com/schemas/imaging/con/ledm/uiconfig/2012/03/15"
NS_DICT = "http://www.hp.com/schemas/imaging/con/dictionaries/1.0/"

# variant: (panel width, height, sysObjectID, model)
VARIANTS = {
    "UIV2": (480, 272, "1.3.6.1.4.1.11.2.3.9.1.2.46", "Sirius UIv2 MFP"),
    "UIV3": (800, 480, "1.3.6.1.4.1.11.2.3.9.1.2.124", "Sirius UIv3 MFP"),
}


def child_text(element, name):
    for child in element.iter():
        if child.tag.rsplit("}", 1)[-1] == name:
            return child.text or ""
    return None


class Printer:
    def __init__(self, variant):
        width, height, self.device_id, self.model = VARIANTS[variant]
        self.variant = variant
        self.image = common.blank_png(width, height)
        self.test_service = variant != "UIV2"
        self.log = []
        self.lock = threading.Lock()

    def record(self, op, **fields):
        with self.lock:
            self.log.append(dict(op=op, **fields))

    def ui_attributes(self):
        attrs = {"userInterfaceId": self.variant, "themeId": "Mocha"}
        items = "".join(f"<Attribute><d:Key>{k}</d:Key><d:ValueString>{v}</d:ValueString></Attribute>"
                        for k, v in attrs.items())
        return f'<UIAttributes xmlns="{NS_UI}" xmlns:d="{NS_DICT}">{items}</UIAttributes>'

    def manifest(self):
        v2 = "<ResourceType>ScreenInfoV2</ResourceType>" if self.variant == "UIV3" else ""
        return (f'<TestServiceManifest xmlns="{NS_TEST}"><Resource><ResourceType>ScreenInfo</ResourceType>'
                f"</Resource>{v2 and '<Resource>' + v2 + '</Resource>'}</TestServiceManifest>")

    def screen_info(self):
        return (f'<ScreenInfo xmlns="{NS_TEST}"><ScreenId>Home</ScreenId><ScreenLabel>Home</ScreenLabel>'
                "<Pages><PageNumber>1</PageNumber><TotalPages>1</TotalPages></Pages>"
                "<LEDs><LED><LEDName>Ready</LEDName><LEDState>On</LEDState></LED></LEDs>"
                '<Widget><Id>copy</Id><Type>Button</Type><Values><Value Property="text">Copy</Value></Values>'
                "<Actions><Action>tap</Action></Actions>"
                "<Geometry><X>20</X><Y>40</Y><Width>120</Width><Height>80</Height></Geometry></Widget>"
                "</ScreenInfo>")


def rest_handler(printer):
    expected = "Basic " + base64.b64encode(f"{USER}:{PASSWORD}".encode()).decode()

    class Handler(BaseHTTPRequestHandler):
        protocol_version = "HTTP/1.1"

        def log_message(self, *args):
            pass

        def reply(self, code, body=b"", kind="text/xml"):
            self.send_response(code)
            if code == 401:
                self.send_header("WWW-Authenticate", 'Basic realm="LEDM"')
            self.send_header("Content-Type", kind)
            self.send_header("Content-Length", str(len(body)))
            self.end_headers()
            self.wfile.write(body)

        def handle_any(self):
            body = self.rfile.read(int(self.headers.get("Content-Length") or 0))
            if self.headers.get("Authorization") != expected:
                return self.reply(401)
            key = (self.command, self.path.rstrip("/"))
            if key == ("GET", "/UIConfig/UIAttributes"):
                return self.reply(200, printer.ui_attributes().encode())
            if key == ("GET", "/TestService/TestServiceManifest.xml"):
                return self.reply(200, printer.manifest().encode())
            if key == ("GET", "/TestService/Config"):
                state = "enabled" if printer.test_service else "disabled"
                return self.reply(200, f'<TestServiceConfig xmlns="{NS_TEST}"><State>{state}</State></TestServiceConfig>'.encode())
            if key[1].startswith("/TestService/UI/") and not printer.test_service:
                return self.reply(403)
            if key in (("GET", "/TestService/UI/ScreenInfo"), ("GET", "/TestService/UI/ScreenInfo/V2")):
                printer.record("ScreenInfo", version="V2" if key[1].endswith("/V2") else "V1")
                return self.reply(200, printer.screen_info().encode())
            if key == ("GET", "/TestService/UI/ScreenCapture"):
                return self.reply(200, printer.image, "image/png")
            if key == ("PUT", "/ProductActions/PowerCycle"):
                printer.record("Reboot")
                return self.reply(200)
            try:
                xml = ET.fromstring(body) if body else None
            except ET.ParseError:
                return self.reply(400)
            if key == ("PUT", "/TestService/Config") and xml is not None:
                printer.test_service = child_text(xml, "State") == "enabled"
                printer.record("TestServiceConfig", state=child_text(xml, "State"))
                return self.reply(200)
            if key == ("POST", "/TestService/UI/ScreenPress") and xml is not None:
                printer.record("PressScreen", x=int(child_text(xml, "X-Coordinate")), y=int(child_text(xml, "Y-Coordinate")))
                return self.reply(200)
            if key == ("POST", "/TestService/UI/KeyPress") and xml is not None:
                printer.record("PressKey", key=xml.text or "")
                return self.reply(200)
            if key == ("PUT", "/TestService/UI/ScreenInfo") and xml is not None:
                printer.record("WidgetAction", id=child_text(xml, "Id"), action=child_text(xml, "Type"))
                return self.reply(200)
            self.reply(404)

        do_GET = do_POST = do_PUT = handle_any

    return Handler


def start(ip, variant):
    printer = Printer(variant)
    table = oids.device_table(printer.device_id, printer.model, variant + "-1", "SIR" + ip.rsplit(".", 1)[1],
                              "20240101", "2024.01.01")
    snmp.start_snmp(ip, table, lambda oid, value: printer.record("SnmpSet", oid=oid, value=str(value)))
    common.serve_http(ip, 443, rest_handler(printer), tls=True)
    common.serve_http(ip, 8099, common.log_handler(printer))
    return printer

"""Stand-in: Dune printers (Dial/ProSelect, Workflow) - the underware JSON command endpoint on
port 80 and SNMP v2c (Python 3 stdlib).

POST .../device/WSFramework/underware/v1/command with {"targetService": app, "command": tcl}
answers {"response": text, "encoding": "plain"}. It serves the underware handshake (readiness,
the public API list, registered apps, instances and commands of mainApp and mainUiApp), the
commands the code calls (ControlPanel getExperience, ApplicationEngine getTheme, KeyHandler
setKeyPress/getSupportedKeys, SystemScheduler shutdown, Cdm get of the identity resource) and the
QML test server operations ("SpiceTestServer PUB_<op> {json}"). Each device keeps a blank PNG of
its panel's size for screenshots. Keys, clicks, wheel turns, typed text, shutdowns and the wake (the
SNMP SET of the sleep mode OID to 1) are kept in a log: GET http://<ip>:8099/log gives it as JSON,
POST .../log/clear empties it.
"""
import base64
import json
import re
import threading
from http.server import BaseHTTPRequestHandler

import common
import oids
import snmp

INSTANCES = [("127.0.0.51", "Dial"), ("127.0.0.52", "Workflow")]

ENDPOINT = "/device/WSFramework/underware/v1/command"
VARIANTS = {
    "Dial": dict(experience="ProSelect", theme="HybridTheme", size=(480, 272),
                 keys=["HOME", "BACK", "CANCEL", "UP", "DOWN", "LEFT", "RIGHT", "ENTER"]),
    "Workflow": dict(experience="Workflow", theme="WorkflowTheme", size=(800, 480),
                     keys=["HOME", "BACK", "CANCEL", "HELP"]),
}
# the public API: component -> {command: [argument types]}; every command returns std::string
API = {
    "SystemSchedulerUw": {"PUB_shutdown": ["int"]},
    "ControlPanelUw": {"PUB_getExperience": []},
    "ApplicationEngineUw": {"PUB_getTheme": []},
    "KeyHandlerUw": {"PUB_setKeyPress": ["const char *"], "PUB_getSupportedKeys": []},
}
APPS = {"mainApp": (9103, ["SystemScheduler"]),
        "mainUiApp": (9113, ["ControlPanel", "ApplicationEngine", "KeyHandler"])}


def public_api():
    spec = {"tgt_rev": "stand-in_x86_64", "appPortDict": {app: port for app, (port, _) in APPS.items()},
            "udwDict": {comp: {"commands": {cmd: {"returnType": "std::string", "args": [[t, "a%d" % i] for i, t in enumerate(args)]}
                                            for cmd, args in cmds.items()}} for comp, cmds in API.items()}}
    return "UDWTOKEN:" + base64.b64encode(json.dumps(spec).encode()).decode()


def words(text):
    """Splits a command into Tcl words: {braced} words lose one level of braces, others their escapes."""
    out = []
    for braced, plain in re.findall(r"\{((?:[^{}]|\{(?:[^{}]|\{[^{}]*\})*\})*)\}|(\S+)", text):
        out.append(braced if plain == "" else re.sub(r"\\([0-7]{3}|.)", lambda m: chr(int(m.group(1), 8)) if len(m.group(1)) == 3 else m.group(1), plain))
    return out


class Device:
    def __init__(self, ip, variant):
        self.ip, self.spec = ip, VARIANTS[variant]
        self.screenshot = common.blank_png(*self.spec["size"])
        self.properties = {}
        self.log = []
        self.lock = threading.Lock()

    def execute(self, app, command):
        w = words(command)
        if w[:2] == ["info", "commands"]:
            if len(w) > 2:  # echoes the command when it exists
                return w[2] if w[2] == "SystemSchedulerUw_PUB_isSystemInitialized" else ""
            instances = APPS.get(app, (0, []))[1]
            return " ".join(inst + "Uw_" + cmd for inst in instances for cmd in API[inst + "Uw"])
        if w[0] == "SystemScheduler" and w[1] in ("PUB_isSystemInitialized", "PUB_isSystemGraphsConnected"):
            return "1"
        if w[:2] == ["SystemScheduler", "PUB_isProcessSchedulerRegistered"]:
            return "1" if w[2] in APPS else "0"
        if w[:2] == ["Framework", "getPublicUdwApi"]:
            return public_api()
        if w[:2] == ["Framework", "PUB_getInstances"]:
            return " ".join("{%sUw %s}" % (inst, inst) for inst in APPS.get(app, (0, []))[1])
        if w[:2] == ["SystemScheduler", "PUB_shutdown"] and app == "mainApp":
            self.log.append({"op": "shutdown", "arg": w[2]})
            return "OK"
        if w[:2] == ["Cdm", "PUB_get"] and w[2] == "/cdm/system/v1/identity":
            return json.dumps({"firmwareVersion": "DN.5.6.0", "firmwareDateCode": "20240301"})
        if app != "mainUiApp":
            raise KeyError(command)
        if w[:2] == ["ControlPanel", "PUB_getExperience"]:
            return self.spec["experience"]
        if w[:2] == ["ApplicationEngine", "PUB_getTheme"]:
            return self.spec["theme"]
        if w[:2] == ["KeyHandler", "PUB_getSupportedKeys"]:
            return "\n".join(self.spec["keys"])
        if w[:2] == ["KeyHandler", "PUB_setKeyPress"]:
            if w[2] not in self.spec["keys"]:
                return "0"
            self.log.append({"op": "key", "key": w[2]})
            return "1"
        if w[0] == "SpiceTestServer":
            return self.test_server(w[1][4:], json.loads(w[2]) if len(w) > 2 and w[2].startswith("{") else w[2:])
        raise KeyError(command)

    def on_set(self, oid, value):
        if oid == oids.SLEEP_MODE and value == 1:
            with self.lock:
                self.log.append({"op": "wake"})

    def test_server(self, op, request):
        if op == "screenshotOperation":
            return json.dumps({"status": "Success", "message": base64.b64encode(self.screenshot).decode()})
        if op == "mouseOperation":
            self.log.append({"op": "mouse", "operation": request["operation"], "selector": request["querySelector"],
                             "x": request["x"], "y": request["y"], "button": request["button"],
                             "wheelX": request["wheelX"], "wheelY": request["wheelY"]})
            return json.dumps({"status": "Success"})
        if op == "keyboardOperation":
            self.log.append({"op": "keyboard", "operation": request["operation"], "selector": request["querySelector"],
                             "text": request["text"]})
            return json.dumps({"status": "Success"})
        if op == "propertyOperation":
            key = (request["querySelector"], request["queryIndex"], request["property"])
            if request["operation"] == "Write":
                self.properties[key] = request["value"]
                return json.dumps({"status": "Success"})
            # every selector finds an item; objectName comes from an "#name" selector
            defaults = {"objectName": request["querySelector"].lstrip("#").split(" ")[0] or "root",
                        "visible": True, "enabled": True, "activeFocus": True}
            return json.dumps({"status": "Success", "value": self.properties.get(key, defaults.get(key[2]))})
        if op == "settingsOperation":
            return json.dumps({"status": "Success", "language": "en", "experience": self.spec["experience"]})
        if op == "isOnHomeScreen":
            return "1"
        if op == "getObjectTreeHeirarchy":
            return "HomeScreenView\n  CurrentAppText"
        raise KeyError(op)


def _handler(device):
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
                with device.lock:
                    return self._send(200, "application/json", json.dumps({"log": device.log}).encode())
            self._send(404, "text/plain", b"not found")

        def do_POST(self):
            data = self.rfile.read(int(self.headers.get("Content-Length") or 0))
            if self.path == "/log/clear" and self.server.server_port == 8099:
                with device.lock:
                    device.log.clear()
                return self._send(200, "application/json", b"{}")
            if not self.path.endswith(ENDPOINT) or self.server.server_port != 80:
                return self._send(404, "text/plain", b"not found")
            request = json.loads(data)
            try:
                with device.lock:
                    response = device.execute(request["targetService"], request["command"])
            except (KeyError, IndexError, ValueError) as e:
                return self._send(500, "application/json", json.dumps({"error": "invalid command: %s" % e}).encode())
            self._send(200, "application/json", json.dumps({"response": response, "encoding": "plain"}).encode())

    return Handler


def start(ip, variant):
    device = Device(ip, variant)
    handler = _handler(device)
    common.serve_http(ip, 80, handler)
    common.serve_http(ip, 8099, handler)
    n = ip.split(".")[-1]
    # device id ends in .5: the Dune branch of the device factories
    snmp.start_snmp(ip, oids.device_table("1.3.6.1.4.1.32473.2.%s.5" % n, "Dune %s stand-in" % variant,
                                          "DN-" + n, "DNSN%s0001" % n, "DN.5.6.0", "20240301"), device.on_set)
    return device

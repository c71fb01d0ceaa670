"""Stand-in: Oz printers (Windjammer, FourLine) for the panel viewer (Python 3 stdlib).

Per instance, on its own loopback address:
- 161/udp SNMP v1/v2c "public" (snmp.py + oids.py): a device id from the Oz lists (.84
  Windjammer, .90 FourLine), the info OIDs, and the control panel objects under
  E = 1.3.6.1.4.1.11.2.3.9.4.2.1:
  - E.4.1.9.1.0 test password: SET 12765 unlocks; only then does the key-press value exist;
  - E.1.2.66.0 key-press value: 0x8000 | y << 16 | x is a touch at (x, y), else an OzHardKey code;
  - E.1.2.64.0 the image checksum and E.1.2.65.1.n the image in OCTET STRING chunks of 256
    bytes: a blank PNG of the panel's size that the stand-in keeps;
  - (Windjammer) E.4.1.9.108.n the widget table: an on-screen keyboard whose Shift key switches
    the labels; a touch on a key types its character;
  - the sleep mode and reset OIDs of oids.py.
- 8099 HTTP: GET /log returns, as JSON, the unlock, every touch, hard key, typed character,
  wake, reset and other SNMP SET so far, e.g. [{"op": "PressScreen", "x": 10, "y": 20}, ...];
  POST /log/clear empties it.
"""
import threading
import zlib

import common
import oids
import snmp

INSTANCES = [("127.0.0.31", "Windjammer"), ("127.0.0.32", "FourLine")]

E = "1.3.6.1.4.1.11.2.3.9.4.2.1"
UNLOCK, PASSWORD = E + ".4.1.9.1.0", 12765
KEY_PRESS = E + ".1.2.66.0"
CHECKSUM = E + ".1.2.64.0"
CHUNKS = E + ".1.2.65.1"
WIDGETS = E + ".4.1.9.108"

# variant: (panel width, height, sysObjectID, model)
VARIANTS = {
    "Windjammer": (640, 240, "1.3.6.1.4.1.11.2.3.9.1.2.84", "Oz Windjammer MFP"),
    "FourLine": (160, 64, "1.3.6.1.4.1.11.2.3.9.1.2.90", "Oz FourLine Printer"),
}

HARD_KEYS = {129: "Start", 130: "Cancel", 131: "Reset", 132: "Clear", 133: "Select", 135: "Return",
             136: "Down", 137: "Up", 138: "Menu", 151: "Status", 152: "Sleep", 163: "Pound", 170: "Star"}
HARD_KEYS.update({176 + n: "Number%d" % n for n in range(10)})

# keyboard rows (unshifted, shifted); '=' and ';' cannot be widget titles
LAYOUT = (["1234567890", "qwertyuiop", "asdfghjkl-", "zxcvbnm.@/"],
          ["!#$%&*()_+", "QWERTYUIOP", "ASDFGHJKL:", "ZXCVBNM,'?"])
KEY_W, KEY_H, TOP = 64, 40, 40


def keyboard(shifted):
    """[(title, x1, y1, x2, y2)]: ten keys a row, then Shift and a space bar."""
    keys = [(c, col * KEY_W, TOP + row * KEY_H, (col + 1) * KEY_W, TOP + (row + 1) * KEY_H)
            for row, line in enumerate(LAYOUT[shifted]) for col, c in enumerate(line)]
    bottom = TOP + 4 * KEY_H
    return keys + [("Shift", 0, bottom, 2 * KEY_W, bottom + KEY_H), (" ", 2 * KEY_W, bottom, 10 * KEY_W, bottom + KEY_H)]


def octets(payload):
    return "%d;%s" % (len(payload), payload)


class Printer:
    def __init__(self, variant):
        width, height, self.device_id, self.model = VARIANTS[variant]
        self.variant = variant
        self.image = common.blank_png(width, height)
        self.shifted = False
        self.log = []
        self.lock = threading.Lock()
        self.table = oids.device_table(self.device_id, self.model, variant + "-1", "OZ" + variant[:2].upper(),
                                       "20240101", "2024.01.01")
        self.table[UNLOCK] = 0
        self.table[CHECKSUM] = zlib.crc32(self.image) & 0x7FFFFFFF
        for i in range(0, len(self.image), 256):
            self.table["%s.%d" % (CHUNKS, i // 256 + 1)] = self.image[i:i + 256]
        if variant == "Windjammer":
            self.publish_keyboard()

    def record(self, op, **fields):
        with self.lock:
            self.log.append(dict(op=op, **fields))

    def publish_keyboard(self):
        for oid in [k for k in self.table if k.startswith(WIDGETS + ".")]:
            del self.table[oid]
        for n, (title, x1, y1, x2, y2) in enumerate(keyboard(self.shifted)):
            # a widget comes in two chunks; a value keeps only the text after its first comma
            state = "Down" if title == "Shift" and self.shifted else "Up"
            self.table["%s.%d" % (WIDGETS, 2 * n + 1)] = octets("WidgetID=%d;WidgetType=Button;WidgetState=%s;" % (n + 1, state))
            self.table["%s.%d" % (WIDGETS, 2 * n + 2)] = octets("Title1=%d,%s;BoundingBox=0,%d:%d,%d:%d;" % (len(title), title, x1, y1, x2, y2))

    def touch(self, x, y):
        self.record("PressScreen", x=x, y=y)
        if self.variant != "Windjammer":
            return
        for title, x1, y1, x2, y2 in keyboard(self.shifted):
            if x1 <= x < x2 and y1 <= y < y2:
                if title == "Shift":
                    self.shifted = not self.shifted
                    self.publish_keyboard()
                else:
                    self.record("Type", char=title)
                return

    def on_set(self, oid, value):
        if oid == UNLOCK and value == PASSWORD:
            self.record("Unlock")
            self.table.setdefault(KEY_PRESS, 0)
        elif oid == KEY_PRESS and value & 0x8000:
            self.touch(value & 0x7FFF, value >> 16)
        elif oid == KEY_PRESS:
            self.record("PressKey", key=HARD_KEYS.get(value, str(value)))
        elif oid == oids.SLEEP_MODE and value == 1:
            self.record("Wake")
        elif oid == oids.GENERAL_RESET:
            self.record("Reset", code=value)
        else:
            self.record("SnmpSet", oid=oid, value=value if isinstance(value, (int, str)) else repr(value))


def start(ip, variant):
    printer = Printer(variant)
    snmp.start_snmp(ip, printer.table, printer.on_set)
    common.serve_http(ip, 8099, common.log_handler(printer))
    return printer

"""Stand-in host: starts the printer stand-ins (one module per family beside this file).

Each family module (jedi, sirius, oz, phoenix, dune) defines INSTANCES = [(ip, variant), ...]
and start(ip, variant), which starts that device's servers in daemon threads and returns.
    python3 stubs/printers/host.py              # every family
    python3 stubs/printers/host.py jedi oz      # only the families named
    python3 stubs/printers/host.py jedi:Omni=127.0.0.61   # one device on the address given
Runs as root (ports 161/udp, 80, 443). A family module that is missing is reported and skipped.
Prints "ready" once every instance is started, then waits until killed.
"""
import importlib
import os
import sys
import threading

FAMILIES = ["jedi", "sirius", "oz", "phoenix", "dune"]


def main(names):
    here = os.path.dirname(os.path.abspath(__file__))
    sys.path.insert(0, here)
    for arg in names or FAMILIES:
        # "family" starts its devices on their own addresses; "family:variant=ip" one device at ip.
        name, _, device = arg.partition(":")
        # Checked by file, since an installed package may share a family's name.
        if not os.path.exists(os.path.join(here, name + ".py")):
            print(f"{name}: no stand-in yet, skipped", flush=True)
            continue
        module = importlib.import_module(name)
        variant, _, ip = device.partition("=")
        for ip, variant in [(ip, variant)] if device else module.INSTANCES:
            module.start(ip, variant)
            print(f"{name}: {variant} on {ip}", flush=True)
    print("ready", flush=True)
    try:
        threading.Event().wait()
    except KeyboardInterrupt:
        pass


if __name__ == "__main__":
    main(sys.argv[1:])

#!/usr/bin/env python3
"""STAND-IN, NOT A PLAYER: a plain stand-in for one TNET300 media player's SNMP
objects, written from what NortaLor's TNETLoader.vb asks of a player. It is no
copy of any real player's software and knows nothing of one beyond that code.

It runs as a net-snmp `pass_persist` handler under Debian's snmpd, one snmpd
per player namespace (started by lab.sh), so snmpd does the SNMP encoding and
the community check; this file only answers snmpd's get / getnext / set lines
for the subtree of TNET300-MIB. Object names and numbers are read from that
MIB file (the same file the program ships), not written in here.

State, all in the player's folder (--dir, e.g. /tmp/tnet300-lab/p1):
  0/ 2/ 4/ ...     files per media.fileTypeIndex (0 media, 2 images, 4 the
                   6-button configuration and other browser files)
  playlists/       playlists stored by storePlaylistFile (named by
                   targetPlaylistFile, e.g. H2, H3)
  xapp/            the external application loaded through system.80
  upgrade/         the last firmware/software image fetched
  config.json      configuration saved by system.configSave (and the version)
  passcode         the XAPP passcode (written by lab.sh at start)
  agent.log        one line per set and per transfer result
Everything else (what plays, transfer state, format progress) lives in memory
and is reset by system.rebootSystem.

Python 3 standard library only.
"""

import argparse
import http.client
import json
import os
import re
import shutil
import socket
import subprocess
import sys
import threading
import time
import urllib.error
import urllib.parse
import urllib.request

# ---------------------------------------------------------------- constants

CAPACITY_KB = 2 * 1024 * 1024      # the card holds 2 GiB
DEFAULT_VERSION = 0x0300           # system.tnetVersion until an upgrade
DEFAULT_RESOLUTION = 4             # monitor.videoDisplayResolution at first start
IMAGE_MAX_BYTES = 16 * 1024 * 1024  # a larger image gives 131 (image too large)
FETCH_TIMEOUT = 30                 # seconds without data before 129 (network error)

# media.transferControl codes, as TNETLoader.vb's WaitTransfer,
# WaitFirmwareBurning and WaitTransferXAPP read them
TX_NULL = 255          # nothing transferred since start/reboot
TX_ACTIVE = 0
TX_COMPLETE = 1
TX_NOSERVER = 128      # cannot reach the HTTP server
TX_NETWORKERROR = 129  # connection broke or timed out during the transfer
TX_FILEERROR = 130     # the server answered with an error, or no room / cannot write
TX_IMAGE_TOO_LARGE = 131
TX_BROWSER_COMPLETE = 144   # browser file, and external application, complete
TX_BROWSER_ERROR = 146      # external application unusable (empty file)
UP_DONE = 240          # upgrade burnt
UP_DOWNLOADED = 241    # upgrade image fetched, about to burn
UP_BURNING_1 = 242     # burning, attempt 1
UP_ERROR = 245         # upgrade image unusable (empty file)

# timing of a format (seconds after system.formatMedia is set)
FORMAT_REQUESTED_S = 2   # state '1' until then
FORMAT_STARTED_S = 8     # state '7' until then (long enough for 2 s polls to see it)
FORMAT_DONE_S = 14       # state '9' with progress until then, 'B' after
# timing of an upgrade after the image is fetched
UPGRADE_PREPARE_S = 2    # 241
UPGRADE_BURN_S = 6       # 242, then 240

MEDIA_STATUS_PREFIX = "Ts000: :"   # 8 characters: chars 8-9 percent, 10 state


def log_line(path, text):
    try:
        with open(path, "a") as f:
            f.write(time.strftime("%H:%M:%S ") + text + "\n")
    except OSError:
        pass


# ---------------------------------------------------------------- MIB reading

def read_mib(path):
    """Return {name: (oid tuple, kind, access)} for the module's nodes.

    kind is 'int', 'str', 'table', 'entry' or 'node'. Reads the plain SMIv1
    forms TNET300-MIB uses: NAME OBJECT IDENTIFIER ::= { ... } and
    NAME OBJECT-TYPE SYNTAX ... ACCESS ... ::= { parent n }."""
    with open(path) as f:
        text = f.read()
    text = re.sub(r'"[^"]*"', '""', text)                 # descriptions
    text = "\n".join(re.sub(r"--.*?(--|$)", " ", line) for line in text.splitlines())
    nodes = {"iso": ((1,), "node", "")}
    defs = []
    for m in re.finditer(r"([a-z][\w-]*)\s+OBJECT\s+IDENTIFIER\s*::=\s*\{([^}]*)\}", text):
        defs.append((m.group(1), m.group(2), "node", ""))
    for m in re.finditer(r"([a-z][\w-]*)\s+OBJECT-TYPE\s+SYNTAX\s+(.*?)\s+ACCESS\s+([\w-]+)"
                         r".*?::=\s*\{([^}]*)\}", text, re.S):
        syntax = m.group(2).strip()
        if syntax.startswith("INTEGER"):
            kind = "int"
        elif syntax.startswith("OCTET STRING"):
            kind = "str"
        elif syntax.startswith("SEQUENCE OF"):
            kind = "table"
        else:
            kind = "entry"
        defs.append((m.group(1), m.group(4), kind, m.group(3)))
    pending = defs
    while pending:
        left = []
        for name, value, kind, access in pending:
            parts = value.split()
            first = parts[0]
            if first not in nodes:
                left.append((name, value, kind, access))
                continue
            oid = nodes[first][0]
            for p in parts[1:]:
                n = re.search(r"(\d+)\)?$", p)
                oid = oid + (int(n.group(1)),)
            nodes[name] = (oid, kind, access)
        if len(left) == len(pending):
            raise SystemExit("TNET300-MIB: cannot place " + ", ".join(x[0] for x in left))
        pending = left
    return nodes


def oid_str(oid):
    return "." + ".".join(str(x) for x in oid)


def parse_oid(s):
    s = s.strip().lstrip(".")
    return tuple(int(x) for x in s.split(".")) if s else ()


# ---------------------------------------------------------------- the player

class SetError(Exception):
    """Carries one of pass_persist's set answers (wrong-value, ...)."""


class Player:
    def __init__(self, folder, mib, iface, reboot_seconds):
        self.dir = folder
        self.iface = iface
        self.reboot_seconds = reboot_seconds
        self.log = os.path.join(folder, "agent.log")
        self.lock = threading.RLock()
        self.nodes = read_mib(mib)
        o = {name: v[0] for name, v in self.nodes.items()}
        self.root = o["tnet300"]
        # scalars by OID; system.80 is found by its number, as the loader names it
        self.scalars = {}
        for name, (oid, kind, access) in self.nodes.items():
            if kind in ("int", "str") and access != "not-accessible" \
                    and oid[:-1] != o["dirListingEntry"]:
                self.scalars[oid] = name
        self.xapp_oid = o["system"] + (80,)
        if self.xapp_oid not in self.scalars:
            raise SystemExit("TNET300-MIB: no object system.80")
        self.col_name = o["fileName"]
        self.col_size = o["fileSize"]
        for sub in ("0", "2", "4", "playlists", "xapp", "upgrade"):
            os.makedirs(os.path.join(folder, sub), exist_ok=True)
        self.opener = urllib.request.build_opener(urllib.request.ProxyHandler({}))
        self.generation = 0
        self.boot()

    # ---- configuration and start-up

    def load_config(self):
        cfg = {"defaultStartupItem": "", "videoDisplayResolution": DEFAULT_RESOLUTION,
               "tnetVersion": DEFAULT_VERSION}
        try:
            with open(os.path.join(self.dir, "config.json")) as f:
                cfg.update(json.load(f))
        except (OSError, ValueError):
            pass
        return cfg

    def save_config(self, cfg):
        path = os.path.join(self.dir, "config.json")
        with open(path + ".tmp", "w") as f:
            json.dump(cfg, f, indent=1)
        os.replace(path + ".tmp", path)

    def boot(self):
        """What a (re)start leaves: saved configuration, nothing in transit."""
        with self.lock:
            self.generation += 1
            cfg = self.load_config()
            self.version = int(cfg["tnetVersion"])
            self.resolution = int(cfg["videoDisplayResolution"])
            self.default_item = str(cfg["defaultStartupItem"])
            self.transfer = TX_NULL
            self.busy = False
            self.file_type = 0
            self.active_layer = 0
            self.play_mode = 0
            self.play_layer = ""
            self.play_media = ""
            self.last_delete = ""
            self.target_playlist = ""
            self.urls = {}
            self.format_start = None
            self.upgrade_pending = None
            self.layers = [None, None]
            self.last_items = [None, None]
            parts = self.default_item.split("%")
            for layer in (0, 1):
                if len(parts) > layer + 1 and parts[layer + 1].strip():
                    try:
                        self.start_item(layer, parts[layer + 1].strip())
                    except SetError:
                        pass

    # ---- files

    def folder(self, ftype):
        return os.path.join(self.dir, str(ftype))

    def listing(self):
        d = self.folder(self.file_type)
        try:
            names = sorted(n for n in os.listdir(d)
                           if not n.startswith(".") and os.path.isfile(os.path.join(d, n)))
        except OSError:
            names = []
        return [(n, os.path.getsize(os.path.join(d, n))) for n in names]

    def used_kb(self):
        total = 0
        for top, _dirs, files in os.walk(self.dir):
            rel = os.path.relpath(top, self.dir).split(os.sep)[0]
            if rel == "." or not (rel.isdigit() or rel in ("playlists", "xapp", "upgrade")):
                continue
            for n in files:
                try:
                    total += (os.path.getsize(os.path.join(top, n)) + 1023) // 1024
                except OSError:
                    pass
        return total

    def free_kb(self):
        return max(0, CAPACITY_KB - self.used_kb())

    def mac(self):
        try:
            with open("/sys/class/net/%s/address" % self.iface) as f:
                text = f.read().strip()
        except OSError:
            out = subprocess.run(["ip", "-o", "link", "show", self.iface],
                                 capture_output=True, text=True).stdout
            m = re.search(r"link/ether ([0-9a-f:]{17})", out)
            text = m.group(1) if m else "00:00:00:00:00:00"
        return text.replace(":", " ").upper()

    # ---- what plays

    def entry_of_playlist(self, pname):
        """First playable entry of stored playlist pname: (type, target) or None."""
        try:
            with open(os.path.join(self.dir, "playlists", pname), errors="replace") as f:
                lines = f.read().splitlines()
        except OSError:
            return None
        for line in lines:
            m = re.match(r"\s*ENTRY\d+\s*=\s*(\w+)\s*,\s*([^,]*)", line, re.I)
            if m and m.group(1).upper() != "LOOP":
                return m.group(1).upper(), m.group(2).strip()
        return ("", "")

    def media_state(self, kind, target):
        """(item, state, code) for one item of kind VIDEO/PICTURE/BROWSER."""
        if kind == "VIDEO":
            ok = os.path.isfile(os.path.join(self.folder(0), target))
            return target, ("PlayingVideoFile", 20) if ok else ("FilePlayError", 30)
        if kind in ("PICTURE", "IMAGE"):
            ok = os.path.isfile(os.path.join(self.folder(2), target))
            return target, ("PlayingPictureFile", 23) if ok else ("FilePlayError", 30)
        if kind == "BROWSER":
            return target, ("PlayingBrowserFile", 24)
        return target, ("FilePlayError", 30)

    def start_item(self, layer, text):
        """Play 'ide::KIND://NAME[?opts]' on layer; raises SetError if malformed."""
        m = re.match(r"ide::(\w+)://([^?]*)", text, re.I)
        if not m or not m.group(2):
            raise SetError("wrong-value")
        kind, name = m.group(1).lower(), m.group(2)
        source = "ide::%s://%s" % (m.group(1), name)
        if kind == "playlist":
            entry = self.entry_of_playlist(name)
            if entry is None:
                item, (state, code) = name, ("FilePlayError", 30)
            else:
                item, (state, code) = self.media_state(*entry)
        elif kind in ("picture", "image"):
            item, (state, code) = self.media_state("PICTURE", name)
        elif kind == "video":
            item, (state, code) = self.media_state("VIDEO", name)
        elif kind == "browser":
            item, (state, code) = self.media_state("BROWSER", name)
        else:
            raise SetError("wrong-value")
        self.layers[layer] = (source, "Layer%d" % (layer + 1), item, state, code)
        self.last_items[layer] = text

    def current_item(self):
        out = []
        for layer in (0, 1):
            it = self.layers[layer]
            out.append(",,,Idle,0" if it is None else "%s,%s,%s,%s,%d" % it)
        return "%".join(out)

    # ---- format

    def media_status(self):
        if self.format_start is None:
            pct, state, text = 0, "0", "Ready"
        else:
            e = time.time() - self.format_start
            if e < FORMAT_REQUESTED_S:
                pct, state, text = 0, "1", "Format requested"
            elif e < FORMAT_STARTED_S:
                pct, state, text = 0, "7", "Format started"
            elif e < FORMAT_DONE_S:
                pct = int(100 * (e - FORMAT_STARTED_S) / (FORMAT_DONE_S - FORMAT_STARTED_S))
                state, text = "9", "Formatting"
            else:
                pct, state, text = 100, "B", "Format done"
        return "%s%02X%s:Compact Flash card (%.2f GB): %s" % (
            MEDIA_STATUS_PREFIX, pct, state, CAPACITY_KB / 1024.0 / 1024.0, text)

    def run_format(self, gen):
        time.sleep(FORMAT_STARTED_S)
        with self.lock:
            if gen != self.generation:
                return
            for n in os.listdir(self.dir):
                p = os.path.join(self.dir, n)
                if os.path.isdir(p) and (n.isdigit() or n in ("playlists", "xapp", "upgrade")):
                    shutil.rmtree(p, ignore_errors=True)
                    os.makedirs(p, exist_ok=True)
            self.layers = [None, None]
            log_line(self.log, "format: media emptied")
        time.sleep(FORMAT_DONE_S - FORMAT_STARTED_S)
        with self.lock:
            if gen == self.generation:
                self.busy = False

    # ---- transfers

    def fetch(self, url, dest_dir, dest_name, limit=None):
        """Fetch url into dest_dir/dest_name; returns a transfer code."""
        tmp = os.path.join(dest_dir, "." + dest_name + ".part")
        try:
            resp = self.opener.open(url, timeout=FETCH_TIMEOUT)
        except urllib.error.HTTPError as e:
            log_line(self.log, "fetch %s: HTTP %s" % (url, e.code))
            return TX_FILEERROR
        except (urllib.error.URLError, OSError, ValueError) as e:
            log_line(self.log, "fetch %s: %s" % (url, e))
            reason = getattr(e, "reason", e)
            if isinstance(reason, (socket.timeout, TimeoutError, ConnectionResetError)):
                return TX_NETWORKERROR
            return TX_NOSERVER
        try:
            size = 0
            room = self.free_kb() * 1024
            with resp, open(tmp, "wb") as out:
                while True:
                    chunk = resp.read(65536)
                    if not chunk:
                        break
                    size += len(chunk)
                    if limit is not None and size > limit:
                        raise ValueError("too large")
                    if size > room:
                        raise IOError("no room on the card")
                    out.write(chunk)
            os.replace(tmp, os.path.join(dest_dir, dest_name))
            log_line(self.log, "fetch %s: %d bytes -> %s" % (url, size,
                                                            os.path.join(dest_dir, dest_name)))
            return TX_COMPLETE
        except ValueError:
            log_line(self.log, "fetch %s: larger than %d bytes" % (url, limit))
            return TX_IMAGE_TOO_LARGE
        except (socket.timeout, TimeoutError, ConnectionError, urllib.error.URLError,
                http.client.HTTPException) as e:
            log_line(self.log, "fetch %s: %s" % (url, e))
            return TX_NETWORKERROR
        except OSError as e:
            log_line(self.log, "fetch %s: %s" % (url, e))
            return TX_FILEERROR
        finally:
            if os.path.exists(tmp):
                os.remove(tmp)

    def start_transfer(self, url, work):
        """Check url, mark the transfer active and run work(gen) in a thread."""
        u = urllib.parse.urlsplit(url)
        if u.scheme.lower() != "http" or not u.hostname:
            raise SetError("wrong-value")
        if self.busy:
            raise SetError("inconsistent-value")
        self.busy = True
        self.transfer = TX_ACTIVE
        gen = self.generation

        def run():
            try:
                work(gen)
            finally:
                with self.lock:
                    if gen == self.generation:
                        self.busy = False
        threading.Thread(target=run, daemon=True).start()

    def finish(self, gen, code, what):
        with self.lock:
            if gen == self.generation:
                self.transfer = code
        log_line(self.log, "%s: transferControl %d" % (what, code))

    @staticmethod
    def url_name(url):
        name = os.path.basename(urllib.parse.unquote(urllib.parse.urlsplit(url).path))
        if not name or name in (".", ".."):
            raise SetError("wrong-value")
        return name

    def store(self, what, url):
        name = self.url_name(url)
        if what == "storeVideoFile":
            dest, limit, ok = self.folder(0), None, TX_COMPLETE
        elif what == "storeImageFile":
            dest, limit, ok = self.folder(2), IMAGE_MAX_BYTES, TX_COMPLETE
        elif what == "storeBrowserFile":
            dest, limit, ok = self.folder(4), None, TX_BROWSER_COMPLETE
        else:  # storePlaylistFile
            dest, limit, ok = os.path.join(self.dir, "playlists"), None, TX_COMPLETE
            name = self.target_playlist or name
        os.makedirs(dest, exist_ok=True)

        def work(gen):
            code = self.fetch(url, dest, name, limit)
            self.finish(gen, ok if code == TX_COMPLETE else code, what)
        self.start_transfer(url, work)

    def upgrade(self, what, url):
        name = self.url_name(url)

        def work(gen):
            code = self.fetch(url, os.path.join(self.dir, "upgrade"), name)
            if code != TX_COMPLETE:
                self.finish(gen, code, what)
                return
            self.finish(gen, UP_DOWNLOADED, what)
            time.sleep(UPGRADE_PREPARE_S)
            self.finish(gen, UP_BURNING_1, what)
            time.sleep(UPGRADE_BURN_S)
            empty = os.path.getsize(os.path.join(self.dir, "upgrade", name)) == 0
            with self.lock:
                if gen == self.generation and not empty:
                    self.upgrade_pending = what
            self.finish(gen, UP_ERROR if empty else UP_DONE, what)
        self.start_transfer(url, work)

    def xapp(self, text):
        parts = text.split(";", 2)
        try:
            with open(os.path.join(self.dir, "passcode")) as f:
                passcode = f.read().strip()
        except OSError:
            passcode = "4711"
        if len(parts) < 2 or parts[0] != passcode:
            log_line(self.log, "system.80: refused (passcode)")
            raise SetError("wrong-value")
        cmd = parts[1].strip().lower()
        d = os.path.join(self.dir, "xapp")
        if cmd == "erasexapp" and len(parts) == 2:
            shutil.rmtree(d, ignore_errors=True)
            os.makedirs(d, exist_ok=True)
            log_line(self.log, "system.80: xapp erased")
        elif cmd == "downloadxapp" and len(parts) == 3:
            url = parts[2].strip()
            name = self.url_name(url)

            def work(gen):
                code = self.fetch(url, d, name)
                if code == TX_COMPLETE:
                    empty = os.path.getsize(os.path.join(d, name)) == 0
                    code = TX_BROWSER_ERROR if empty else TX_BROWSER_COMPLETE
                self.finish(gen, code, "system.80 downloadxapp")
            self.start_transfer(url, work)
        else:
            raise SetError("wrong-value")

    # ---- reboot

    def reboot(self):
        def run():
            time.sleep(0.5)            # let snmpd send the answer to this set first
            subprocess.run(["ip", "link", "set", "dev", self.iface, "down"])
            log_line(self.log, "reboot: down for %d s" % self.reboot_seconds)
            time.sleep(self.reboot_seconds)
            with self.lock:
                if self.upgrade_pending:
                    cfg = self.load_config()
                    cfg["tnetVersion"] = int(cfg["tnetVersion"]) + 1
                    self.save_config(cfg)
                self.boot()
            subprocess.run(["ip", "link", "set", "dev", self.iface, "up"])
            log_line(self.log, "reboot: up")
        threading.Thread(target=run, daemon=True).start()

    # ---- SNMP objects

    def value(self, name):
        """(pass_persist type, value text) of scalar name."""
        if name == "tnetVersion":
            return "integer", self.version
        if name in ("rebootSystem", "configSave", "formatMedia"):
            return "integer", 0
        if name == "mediaStatus":
            return "string", self.media_status()
        if name in ("firmwareUpgradeAddress", "softwareUpgradeAddress", "storeVideoFile",
                    "storeImageFile", "storeBrowserFile", "storePlaylistFile"):
            return "string", self.urls.get(name, "")
        if name == "macAddress":
            return "octet", self.mac()
        if name == "fileTypeIndex":
            return "integer", self.file_type
        if name == "deleteMediaFile":
            return "string", self.last_delete
        if name == "freeSpace":
            return "integer", self.free_kb()
        if name == "transferControl":
            return "integer", self.transfer
        if name == "targetPlaylistFile":
            return "string", self.target_playlist
        if name == "playMode":
            return "integer", self.play_mode
        if name == "playLayer":
            return "string", self.play_layer
        if name == "activeLayer":
            return "integer", self.active_layer
        if name == "playMedia":
            return "string", self.play_media
        if name == "currentItemBeingPlayed":
            return "string", self.current_item()
        if name == "defaultStartupItem":
            return "string", self.default_item
        if name == "videoDisplayResolution":
            return "integer", self.resolution
        return "string", ""       # system.80 and anything new: reads empty

    def instances(self):
        """All (oid, type, value) that exist now, in OID order."""
        out = []
        for oid, name in self.scalars.items():
            t, v = self.value(name)
            out.append((oid + (0,), t, v))
        rows = self.listing()
        for i, (n, s) in enumerate(rows, 1):
            out.append((self.col_name + (i,), "string", n))
            out.append((self.col_size + (i,), "integer", s))
        out.sort(key=lambda x: x[0])
        return out

    def get(self, oid, nxt):
        with self.lock:
            for inst in self.instances():
                if (inst[0] > oid) if nxt else (inst[0] == oid):
                    return inst
        return None

    def set(self, oid, typ, val):
        with self.lock:
            name = self.scalars.get(oid[:-1]) if oid[-1:] == (0,) else None
            if name is None:
                raise SetError("not-writable")
            kind, access = self.nodes[name][1], self.nodes[name][2]
            if access != "read-write":
                raise SetError("not-writable")
            if kind == "int":
                if typ != "integer":
                    raise SetError("wrong-type")
                v = int(val)
            else:
                if typ == "octet":
                    val = bytes.fromhex(val).decode("latin-1")
                elif typ != "string":
                    raise SetError("wrong-type")
                if len(val) > 255 or "\n" in val:
                    raise SetError("wrong-length")
                v = val
            log_line(self.log, "set %s = %r" % (name, v))
            if oid[:-1] == self.xapp_oid:
                self.xapp(v)
            elif name == "rebootSystem":
                if v != 1:
                    raise SetError("wrong-value")
                self.reboot()
            elif name == "configSave":
                if v != 1:
                    raise SetError("wrong-value")
                cfg = self.load_config()
                cfg["defaultStartupItem"] = self.default_item
                cfg["videoDisplayResolution"] = self.resolution
                self.save_config(cfg)
            elif name == "formatMedia":
                if self.busy:
                    raise SetError("inconsistent-value")
                self.busy = True
                self.format_start = time.time()
                threading.Thread(target=self.run_format, args=(self.generation,),
                                 daemon=True).start()
            elif name in ("firmwareUpgradeAddress", "softwareUpgradeAddress"):
                self.upgrade(name, v)
                self.urls[name] = v
            elif name in ("storeVideoFile", "storeImageFile", "storeBrowserFile",
                          "storePlaylistFile"):
                self.store(name, v)
                self.urls[name] = v
            elif name == "fileTypeIndex":
                if not 0 <= v <= 7:
                    raise SetError("wrong-value")
                self.file_type = v
            elif name == "deleteMediaFile":
                self.delete(v)
                self.last_delete = v
            elif name == "targetPlaylistFile":
                if v and ("/" in v or v in (".", "..")):
                    raise SetError("wrong-value")
                self.target_playlist = v
            elif name == "playMode":
                layer, cmd = (v >> 4) - 1, v & 15
                if layer not in (0, 1) or cmd not in (1, 2):
                    raise SetError("wrong-value")
                if cmd == 1:
                    self.layers[layer] = None
                elif self.last_items[layer]:
                    self.start_item(layer, self.last_items[layer])
                self.play_mode = v
            elif name == "activeLayer":
                if v not in (0, 1):
                    raise SetError("wrong-value")
                self.active_layer = v
            elif name == "playLayer":
                if not v.lower().startswith("ide::playlist://"):
                    raise SetError("wrong-value")
                self.start_item(self.active_layer, v)
                self.play_layer = v
            elif name == "playMedia":
                self.start_item(self.active_layer, v)
                self.play_media = v
            elif name == "defaultStartupItem":
                self.default_item = v
            elif name == "videoDisplayResolution":
                if not 0 <= v <= 255:
                    raise SetError("wrong-value")
                self.resolution = v
            else:
                raise SetError("not-writable")

    def delete(self, pattern):
        if not pattern or "/" in pattern or pattern in (".", ".."):
            raise SetError("wrong-value")
        d = self.folder(self.file_type)
        if os.path.isfile(os.path.join(d, pattern)):
            names = [pattern]
        else:   # '?' stands for any one character (the loader sends spaces as '?')
            rx = re.compile("".join("." if c == "?" else re.escape(c) for c in pattern) + r"\Z")
            try:
                names = [n for n in os.listdir(d) if rx.match(n)]
            except OSError:
                names = []
        for n in names:
            os.remove(os.path.join(d, n))
        log_line(self.log, "delete %r in %s: %s" % (pattern, d, names or "nothing matched"))


# ---------------------------------------------------------------- pass_persist loop

def main():
    ap = argparse.ArgumentParser(description=__doc__.splitlines()[0])
    ap.add_argument("--dir", help="the player's state folder")
    ap.add_argument("--mib", required=True, help="path of TNET300-MIB")
    ap.add_argument("--root", action="store_true",
                    help="print the OID of the MIB's enterprise subtree and exit")
    ap.add_argument("--iface", default="eth0", help="the player's network interface")
    ap.add_argument("--reboot-seconds", type=int, default=3)
    args = ap.parse_args()
    if args.root:
        print(oid_str(read_mib(args.mib)["technovare"][0]))
        return
    if not args.dir:
        ap.error("--dir is required")
    player = Player(args.dir, args.mib, args.iface, args.reboot_seconds)

    def out(*lines):
        sys.stdout.write("".join(str(x) + "\n" for x in lines))
        sys.stdout.flush()

    while True:
        line = sys.stdin.readline()
        if not line:
            return
        cmd = line.strip().lower()
        if cmd == "ping":
            out("PONG")
        elif cmd in ("get", "getnext"):
            oid = parse_oid(sys.stdin.readline())
            inst = player.get(oid, cmd == "getnext")
            if inst is None:
                out("NONE")
            else:
                out(oid_str(inst[0]), inst[1], inst[2])
        elif cmd == "set":
            oid = parse_oid(sys.stdin.readline())
            typ, _, val = sys.stdin.readline().rstrip("\n").partition(" ")
            if len(val) >= 2 and val[0] == '"' and val[-1] == '"':
                val = val[1:-1]
            try:
                player.set(oid, typ.lower(), val)
                out("DONE")
            except SetError as e:
                out(str(e))
            except (ValueError, OSError) as e:
                log_line(player.log, "set failed: %s" % e)
                out("wrong-value")
        elif cmd:
            out("NONE")


if __name__ == "__main__":
    main()

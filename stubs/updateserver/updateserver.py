#!/usr/bin/env python3
"""Stand-in for the program's update server (the real one cannot be had here).

Answers GET /update.php?v=VERSION&id=ID, as DialogCheckForUpdates asks it, with the XML that
System.Xml.Serialization.XmlSerializer writes for CLAppUpdate.update, built from the releases given
on the command line; there is no canned answer. v is the program's version without dots (1.0.0.0
-> 1000); a release is newer when its version, taken to four parts and without dots, is a larger
number. The newest such release answers update_available true with its installer link,
description and version; if none is newer, update_available is false. id is not looked at.

    python3 updateserver.py PORT --release 1.2.0 http://127.0.0.1:PORT/setup.exe "text" [...]

Binds 127.0.0.1 only; prints "listening on 127.0.0.1:PORT" once it accepts connections.
"""
import argparse
import http.server
import sys
import urllib.parse
from xml.sax.saxutils import escape


def number(version):
    parts = (version.split(".") + ["0", "0", "0", "0"])[:4]
    return int("".join(parts))


def answer(releases, v):
    newer = [r for r in releases if number(r[0]) > int(v)]
    if not newer:
        fields = [("update_available", "false")]
    else:
        version, installer, description = max(newer, key=lambda r: number(r[0]))
        fields = [("update_available", "true"), ("installer", installer),
                  ("description", description), ("update_version", version)]
    body = "".join("  <%s>%s</%s>\n" % (k, escape(val, {"\r": "&#xD;"}), k) for k, val in fields)
    return ('<?xml version="1.0" encoding="utf-8"?>\n'
            '<update xmlns:xsi="http://www.w3.org/2001/XMLSchema-instance" '
            'xmlns:xsd="http://www.w3.org/2001/XMLSchema">\n' + body + "</update>")


def main():
    p = argparse.ArgumentParser(description="Stand-in update server")
    p.add_argument("port", type=int)
    p.add_argument("--release", nargs=3, action="append", default=[],
                   metavar=("VERSION", "INSTALLER", "DESCRIPTION"))
    args = p.parse_args()

    class Handler(http.server.BaseHTTPRequestHandler):
        def do_GET(self):
            url = urllib.parse.urlsplit(self.path)
            v = urllib.parse.parse_qs(url.query).get("v", [""])[0]
            if url.path != "/update.php":
                return self.send_error(404)
            if not v.isdigit():
                return self.send_error(400, "v must be the version without dots")
            data = answer(args.release, v).encode("utf-8")
            self.send_response(200)
            self.send_header("Content-Type", "text/xml; charset=utf-8")
            self.send_header("Content-Length", str(len(data)))
            self.end_headers()
            self.wfile.write(data)

    server = http.server.ThreadingHTTPServer(("127.0.0.1", args.port), Handler)
    print("listening on 127.0.0.1:%d" % server.server_address[1], flush=True)
    try:
        server.serve_forever()
    except KeyboardInterrupt:
        pass


if __name__ == "__main__":
    sys.exit(main())

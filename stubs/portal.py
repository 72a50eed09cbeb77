#!/usr/bin/python3
"""Stand-in for the servers that DortaNex and mk talk to, which can't be had here.

One process serves, on this machine:
  - HTTP on 127.0.0.1:80, both as the mod portal's web service, the portal site, the upload
    host and the two update servers (reached through http_proxy=http://127.0.0.1:80/, so the
    request line carries the whole URL) and as http://localhost/ itself;
  - FTP on 127.0.0.1:21 (Debian's python3-pyftpdlib), where uploads land.

Every answer is computed from the data folder (catalogue.json, mods/<name>/ zipped on request,
release/ with its VERSION) and from what the program sent. What the program records (downloads,
uploaded files, upload registrations) goes to the state folder.

    /usr/bin/python3 stubs/portal.py [--data DIR] [--state DIR] [--latest VERSION]
"""
import argparse
import io
import json
import os
import shutil
import threading
import zipfile
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer
from urllib.parse import parse_qs, urlsplit
from xml.sax.saxutils import quoteattr, escape

from pyftpdlib.authorizers import DummyAuthorizer
from pyftpdlib.handlers import FTPHandler
from pyftpdlib.servers import FTPServer

FTP_USER, FTP_PASSWORD = "upload@modsupdate.example", "PASSWORD_PLACEHOLDER"
HERE = os.path.dirname(os.path.abspath(__file__))
args = None
lock = threading.Lock()


def catalogue():
    with open(os.path.join(args.data, "catalogue.json")) as f:
        return json.load(f)


def state():
    path = os.path.join(args.state, "state.json")
    if os.path.exists(path):
        with open(path) as f:
            return json.load(f)
    return {"downloads": {}, "uploads": []}


def save_state(st):
    with open(os.path.join(args.state, "state.json"), "w") as f:
        json.dump(st, f, indent=1)


def version_tuple(v):
    return tuple(int(p) if p.isdigit() else 0 for p in v.strip().split("."))


def latest_version():
    if args.latest:
        return args.latest
    with open(os.path.join(args.data, "release", "VERSION")) as f:
        return f.read().strip()


def arbo():
    """The mod tree: a root whose first child holds the top-level categories."""
    cat = catalogue()
    links = ",".join("croisement(%d;%d)" % (a, b) for a, b in cat.get("croisement", []))
    out = ["<arbo" + (" link=%s" % quoteattr(links) if links else "") + '><obj id="0" name="Mods">']
    for c in cat["categories"]:
        attrs = 'id="%d" name=%s' % (c["id"], quoteattr(c["name"]))
        if "link" in c:
            attrs += " link=%s" % quoteattr(c["link"])
        out.append("<obj %s>" % attrs)
        for m in c.get("mods", []):
            out.append('<mod id="%d" name=%s rep=%s/>' % (m["id"], quoteattr(m["name"]), quoteattr(m["rep"])))
        out.append("</obj>")
    out.append("</obj></arbo>")
    return "".join(out)


def find_mod(idmods):
    for c in catalogue()["categories"]:
        for m in c.get("mods", []):
            if str(m["id"]) == idmods:
                return m
    return None


def mod_zip(name):
    """The mod's folder zipped, with the folder as the top level of the archive."""
    folder = os.path.join(args.data, "mods", os.path.basename(name))
    if not os.path.isdir(folder):
        return None
    buf = io.BytesIO()
    with zipfile.ZipFile(buf, "w", zipfile.ZIP_DEFLATED) as z:
        for root, _, files in os.walk(folder):
            for fn in sorted(files):
                full = os.path.join(root, fn)
                z.write(full, os.path.join(os.path.basename(folder), os.path.relpath(full, folder)))
    return buf.getvalue()


class Handler(BaseHTTPRequestHandler):
    protocol_version = "HTTP/1.1"

    def answer(self, body, code=200, ctype="text/html; charset=utf-8"):
        if isinstance(body, str):
            body = body.encode("utf-8")
        self.send_response(code)
        self.send_header("Content-Type", ctype)
        self.send_header("Content-Length", str(len(body)))
        self.end_headers()
        self.wfile.write(body)

    def request_parts(self):
        url = urlsplit(self.path)
        host = url.netloc or self.headers.get("Host", "localhost")
        return host.split(":")[0], url.path, {k: v[0] for k, v in parse_qs(url.query).items()}

    def do_GET(self):
        host, path, q = self.request_parts()
        name = path.rsplit("/", 1)[-1]
        if name == "test.html":
            return self.answer("<html><body>ok</body></html>")
        if name == "ini.php":
            return self.answer("OK")
        if path in ("/", "/category.php"):
            text = ", ".join("%s=%s" % kv for kv in sorted(q.items()))
            return self.answer("<html><body><h1>%s%s</h1><p>%s</p></body></html>" % (escape(host), escape(path), escape(text)))
        if name == "getarbo.php":
            return self.answer(arbo(), ctype="text/xml")
        if name == "getMods.php":
            return self.get_mods(host, q)
        if path.startswith("/mods/") and name.endswith(".zip"):
            data = mod_zip(name[:-4])
            return self.answer(data, ctype="application/zip") if data else self.answer("no such mod", 404)
        if name == "getModsRep.php":
            with lock:
                st = state()
                upload = "upload_%d" % (len(st["uploads"]) + 1)
            return self.answer("%s;ftp://localhost/" % upload)
        if name == "mouve.php":
            return self.mouve(q.get("file", ""))
        if name == "version.php":
            return self.version(host, q.get("version", ""))
        if path.startswith("/release/"):
            full = os.path.join(args.data, "release", os.path.basename(name))
            if name != "VERSION" and os.path.isfile(full):
                with open(full, "rb") as f:
                    return self.answer(f.read(), ctype="application/octet-stream")
        return self.answer("not found", 404)

    def get_mods(self, host, q):
        mod = find_mod(q.get("idmods", ""))
        if mod is None:
            return self.answer("no such mod", 404)
        if q.get("op") == "dwnled":
            with lock:
                st = state()
                st["downloads"][str(mod["id"])] = st["downloads"].get(str(mod["id"]), 0) + 1
                save_state(st)
            return self.answer("OK")
        return self.answer("<x><mod><name>%s</name><path>http://%s/mods/%s.zip</path><rep>%s</rep></mod></x>"
                           % (escape(mod["name"]), host, escape(mod["name"]), escape(mod["rep"])), ctype="text/xml")

    def mouve(self, filename):
        filename = os.path.basename(filename)
        src = os.path.join(args.state, "ftp", filename)
        if not filename or not os.path.isfile(src):
            return self.answer("no such file", 404)
        shutil.move(src, os.path.join(args.state, "ftp", "validation", filename))
        return self.answer("OK")

    def version(self, host, asked):
        latest = latest_version()
        if not asked or version_tuple(asked) >= version_tuple(latest):
            return self.answer("", ctype="text/plain")
        folder = os.path.join(args.data, "release")
        lines = ["OK"] + ["http://%s/release/%s;%s" % (host, f, f) for f in sorted(os.listdir(folder)) if f != "VERSION"]
        return self.answer("\n".join(lines), ctype="text/plain")

    def do_POST(self):
        host, path, q = self.request_parts()
        body = self.rfile.read(int(self.headers.get("Content-Length", "0"))).decode("ascii", "replace")
        if path.rsplit("/", 1)[-1] != "getModsRep.php":
            return self.answer("not found", 404)
        form = {k: v[0] for k, v in parse_qs(body, keep_blank_values=True).items()}
        record = {k: form.get(k, "") for k in ("modsname", "cat", "filesize", "filepath", "folder")}
        with lock:
            st = state()
            st["uploads"].append(record)
            save_state(st)
        return self.answer("OK")

    def log_message(self, fmt, *a):
        print("http: " + fmt % a, flush=True)


def main():
    global args
    p = argparse.ArgumentParser(description=__doc__.splitlines()[0])
    p.add_argument("--data", default=os.path.join(HERE, "data"))
    p.add_argument("--state", default="/tmp/dortanex-stub")
    p.add_argument("--latest", help="announce this version as the latest release")
    args = p.parse_args()
    os.makedirs(os.path.join(args.state, "ftp", "validation"), exist_ok=True)

    authorizer = DummyAuthorizer()
    authorizer.add_user(FTP_USER, FTP_PASSWORD, os.path.join(args.state, "ftp"), perm="elradfmw")
    FTPHandler.authorizer = authorizer
    ftp = FTPServer(("127.0.0.1", 21), FTPHandler)
    threading.Thread(target=ftp.serve_forever, daemon=True).start()
    print("stand-in serving http://127.0.0.1:80/ and ftp://127.0.0.1:21/ (state in %s)" % args.state, flush=True)
    ThreadingHTTPServer(("127.0.0.1", 80), Handler).serve_forever()


if __name__ == "__main__":
    main()

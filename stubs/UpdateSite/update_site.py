# Stand-in for the update site that GarroVel's Service1 asks (gcd_check_update.php).
# It serves the updates that a folder holds, one file per version named <version>.<ext>
# (e.g. 2.8.exe).
# Usage: python3 update_site.py FOLDER [PORT]   (loopback; PORT 0 takes a free one)
import os
import sys
from http.server import BaseHTTPRequestHandler, HTTPServer
from urllib.parse import parse_qs, urlsplit

FOLDER = sys.argv[1]


def unhex(s):
    # Service1.ToHex sends each character as two hex digits.
    try:
        return bytes.fromhex(s).decode("latin-1")
    except ValueError:
        return ""


def number(s):
    try:
        return float(s)
    except ValueError:
        return None


def newest():
    found = [(number(os.path.splitext(n)[0]), n) for n in os.listdir(FOLDER)]
    found = [f for f in found if f[0] is not None]
    return max(found) if found else (None, "")


class Handler(BaseHTTPRequestHandler):
    def do_GET(self):
        url = urlsplit(self.path)
        if url.path == "/gcd_check_update.php":
            self.check(parse_qs(url.query))
        elif url.path.startswith("/files/"):
            self.file(os.path.basename(url.path))
        else:
            self.send_error(404)

    def check(self, query):
        idrs = unhex(query.get("idrs", [""])[0])
        ver = unhex(query.get("ver", [""])[0])
        if not idrs:
            return self.answer("OK=0;;")
        version, name = newest()
        if version is None or version <= (number(ver) or 0):
            return self.answer("OK=1;;version=%s;;link=;;" % ver)
        link = "http://%s/files/%s" % (self.headers["Host"], name)
        self.answer("OK=1;;version=%s;;link=%s;;" % (os.path.splitext(name)[0], link))

    def file(self, name):
        path = os.path.join(FOLDER, name)
        if not os.path.isfile(path):
            return self.send_error(404)
        with open(path, "rb") as f:
            self.answer(f.read(), "application/octet-stream")

    def answer(self, body, kind="text/plain"):
        body = body.encode() if isinstance(body, str) else body
        self.send_response(200)
        self.send_header("Content-Type", kind)
        self.send_header("Content-Length", str(len(body)))
        self.end_headers()
        self.wfile.write(body)


server = HTTPServer(("127.0.0.1", int(sys.argv[2]) if len(sys.argv) > 2 else 8765), Handler)
print("http://127.0.0.1:%d/" % server.server_port, flush=True)
server.serve_forever()

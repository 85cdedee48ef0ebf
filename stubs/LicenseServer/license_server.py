#!/usr/bin/env python3
# Stand-in for the PelreRex cloud-licensing server (the vendor's service cannot be had).
# It refuses every request: HTTP 403 with a <serverError> body. It grants no licence.
# The port is a setting: first argument, else LICENSE_SERVER_PORT, else 18743. Listens on 127.0.0.1 only.
import os
import sys
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer

REFUSAL = (b'<?xml version="1.0" encoding="utf-8"?>'
           b'<serverError><errorCode>1</errorCode>'
           b'<errorMessage>No licence is issued for this customer and product.</errorMessage></serverError>')


class RefusingHandler(BaseHTTPRequestHandler):
    def refuse(self):
        self.send_response(403)
        self.send_header("Content-Type", "text/xml; charset=utf-8")
        self.send_header("Content-Length", str(len(REFUSAL)))
        self.end_headers()
        if self.command != "HEAD":
            self.wfile.write(REFUSAL)

    do_GET = do_POST = do_PUT = do_DELETE = do_HEAD = refuse

    def log_message(self, fmt, *args):
        sys.stderr.write("license-server refused: %s\n" % (fmt % args))


if __name__ == "__main__":
    port = int(sys.argv[1] if len(sys.argv) > 1 else os.environ.get("LICENSE_SERVER_PORT", "18743"))
    ThreadingHTTPServer(("127.0.0.1", port), RefusingHandler).serve_forever()

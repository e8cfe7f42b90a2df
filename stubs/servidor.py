# Stand-in for the update server that DescargaNuevaVersion asks: serves the folder servidor/ beside
# this file over HTTP on 127.0.0.1, at the port given on the command line (python3 servidor.py PORT).
# It answers a request by its URL's path both in origin form (GET /DownLoads/...) and in proxy form
# (GET http://host/DownLoads/...), so that the program's fixed server address reaches it through
# the setting http_proxy=http://127.0.0.1:PORT. Python's own http.server does the serving.
import functools
import http.server
import os
import sys
import urllib.parse


class Manejador(http.server.SimpleHTTPRequestHandler):
    def send_head(self):
        self.path = urllib.parse.urlsplit(self.path).path or "/"
        return super().send_head()


carpeta = os.path.join(os.path.dirname(os.path.abspath(__file__)), "servidor")
servidor = http.server.ThreadingHTTPServer(("127.0.0.1", int(sys.argv[1])), functools.partial(Manejador, directory=carpeta))
servidor.serve_forever()

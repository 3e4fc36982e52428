#!/usr/bin/env python3
"""Stand-in for the vendor's update site (www.telsano.example, www.vendor.example,
www.vendor-site.example) that Help > Check Latest Release downloads from.

The programs reach it as their HTTP proxy (http_proxy), so every request names a full URL;
the host is ignored and the URL path is served from the root folder.
Usage: server.py PORT [ROOT]   (ROOT defaults to this script's folder)
"""
import http.server
import os
import sys
import urllib.parse


class Handler(http.server.SimpleHTTPRequestHandler):
    def translate_path(self, path):
        return super().translate_path(urllib.parse.urlsplit(path).path)


def main():
    port = int(sys.argv[1])
    root = sys.argv[2] if len(sys.argv) > 2 else os.path.dirname(os.path.abspath(__file__))
    os.chdir(root)
    http.server.ThreadingHTTPServer(('127.0.0.1', port), Handler).serve_forever()


if __name__ == '__main__':
    main()

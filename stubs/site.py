#!/usr/bin/env python3
"""Stand-in for the vendor's web site: serves the files of a folder (--root, by default site/ beside
this file) over HTTP on 127.0.0.1:--port. The program reaches it unchanged through http_proxy (set
by stubs/run), so a request names the whole URL; only its path is looked up in the folder."""
import argparse
import functools
import http.server
import os
import urllib.parse


class Site(http.server.SimpleHTTPRequestHandler):
    def translate_path(self, path):
        return super().translate_path(urllib.parse.urlsplit(path).path)


def main():
    parser = argparse.ArgumentParser(description=__doc__.split('\n')[0])
    parser.add_argument('--root', default=os.path.join(os.path.dirname(os.path.abspath(__file__)), 'site'))
    parser.add_argument('--port', type=int, default=int(os.environ.get('SITE_PORT', 8089)))
    args = parser.parse_args()
    handler = functools.partial(Site, directory=args.root)
    http.server.ThreadingHTTPServer(('127.0.0.1', args.port), handler).serve_forever()


if __name__ == '__main__':
    main()

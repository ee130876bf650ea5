#!/usr/bin/python3
"""Stand-in for the maker's update server, on Debian's pyftpdlib.

Serves ROOT on 127.0.0.1 port 21 for one user. LIST expands a pattern such as *.SFD itself
and writes each line in the columns that OblaVel reads: the size at column 33, the name at
column 58, lines ending in CRLF. RETR and STOR are pyftpdlib's own.
Usage: ftp_server.py ROOT USER PASSWORD
"""
import fnmatch
import os
import sys
import time

from pyftpdlib.authorizers import DummyAuthorizer
from pyftpdlib.handlers import FTPHandler
from pyftpdlib.servers import FTPServer


class Handler(FTPHandler):
    def ftp_LIST(self, path):
        folder, pattern = (path, "*") if os.path.isdir(path) else os.path.split(path)
        try:
            names = sorted(n for n in os.listdir(folder) if fnmatch.fnmatchcase(n, pattern))
        except OSError as err:
            self.respond("550 %s." % err.strerror)
            return None
        lines = []
        for name in names:
            st = os.stat(os.path.join(folder, name))
            kind = "d" if os.path.isdir(os.path.join(folder, name)) else "-"
            when = time.strftime("%b %d %H:%M", time.localtime(st.st_mtime))
            lines.append("%srw-r--r-- %3d %-8s %-8s %10d %s %s\r\n"
                         % (kind, 1, "owner", "group", st.st_size, when, name))
        self.push_dtp_data("".join(lines).encode("utf-8"), cmd="LIST")
        return path


def main():
    root, user, password = sys.argv[1:4]
    authorizer = DummyAuthorizer()
    authorizer.add_user(user, password, root, perm="elradfmw")
    Handler.authorizer = authorizer
    FTPServer(("127.0.0.1", 21), Handler).serve_forever()


if __name__ == "__main__":
    main()

# Stand-in for the update FTP server, which can't be had here (not the real server).
# It hands on to Debian's pyftpdlib: serves FOLDER on 127.0.0.1:PORT to one user, read and
# write. One change: a folder's size in a listing is 0, as on the Windows FTP servers the
# updater was written for (FTP.ftpGetOnlyFiles takes "size 0 and a d" as a folder).
# Start: /usr/bin/python3 stubs/ftp_server.py FOLDER PORT USER PASSWORD
import os
import stat
import sys

from pyftpdlib.authorizers import DummyAuthorizer
from pyftpdlib.filesystems import AbstractedFS
from pyftpdlib.handlers import FTPHandler
from pyftpdlib.servers import FTPServer


class WindowsListingFS(AbstractedFS):
    def lstat(self, path):
        st = super().lstat(path)
        if stat.S_ISDIR(st.st_mode):
            st = os.stat_result(tuple(st)[:6] + (0,) + tuple(st)[7:])
        return st


def main():
    folder, port, user, password = sys.argv[1], int(sys.argv[2]), sys.argv[3], sys.argv[4]
    authorizer = DummyAuthorizer()
    authorizer.add_user(user, password, folder, perm="elradfmw")
    handler = FTPHandler
    handler.authorizer = authorizer
    handler.abstracted_fs = WindowsListingFS
    FTPServer(("127.0.0.1", port), handler).serve_forever()


if __name__ == "__main__":
    main()

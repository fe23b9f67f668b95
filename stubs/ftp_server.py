# Stand-in for the update FTP server, which can't be had here (not the real server).
# It hands on to Debian's pyftpdlib: serves FOLDER on 127.0.0.1:PORT to one user, read and
# write.
# Start: /usr/bin/python3 stubs/ftp_server.py FOLDER PORT USER PASSWORD
import sys

from pyftpdlib.authorizers import DummyAuthorizer
from pyftpdlib.handlers import FTPHandler
from pyftpdlib.servers import FTPServer


def main():
    folder, port, user, password = sys.argv[1], int(sys.argv[2]), sys.argv[3], sys.argv[4]
    authorizer = DummyAuthorizer()
    authorizer.add_user(user, password, folder, perm="elradfmw")
    handler = FTPHandler
    handler.authorizer = authorizer
    FTPServer(("127.0.0.1", port), handler).serve_forever()


if __name__ == "__main__":
    main()

# Stands in for the FTP server that receives the exam media (the "FTP_URL" setting in [_sys].[Settings] of
# [online-dorterex]): pyftpdlib on 127.0.0.1, one login, writing into the folder that the web site stand-in serves.
# Usage: python3 server.py <port> <folder> <user> <password>
import sys
from pyftpdlib.authorizers import DummyAuthorizer
from pyftpdlib.handlers import FTPHandler
from pyftpdlib.servers import FTPServer

port, folder, user, password = int(sys.argv[1]), sys.argv[2], sys.argv[3], sys.argv[4]
authorizer = DummyAuthorizer()
authorizer.add_user(user, password, folder, perm="elradfmw")
FTPHandler.authorizer = authorizer
FTPHandler.masquerade_address = "127.0.0.1"
FTPServer(("127.0.0.1", port), FTPHandler).serve_forever()

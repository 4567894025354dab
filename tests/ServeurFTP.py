#!/usr/bin/python3
# Remplaçant local du serveur FTP de l'éditeur : sert le dossier donné sur l'adresse et le port
# donnés, en lecture et en écriture, et accepte tout utilisateur et tout mot de passe (ceux que
# le programme envoie ne sont ni connus ni lus ici ; rien n'est journalisé, pour ne pas les écrire).
# Usage : /usr/bin/python3 ServeurFTP.py DOSSIER [ADRESSE [PORT]]   (par défaut 127.0.0.1 21)
import logging
import sys
from pyftpdlib.authorizers import DummyAuthorizer
from pyftpdlib.handlers import FTPHandler
from pyftpdlib.servers import FTPServer


class ToutAccepter(DummyAuthorizer):
    def __init__(self, dossier):
        super().__init__()
        self.dossier = dossier

    def validate_authentication(self, username, password, handler):
        return None

    def has_user(self, username):
        return True

    def get_home_dir(self, username):
        return self.dossier

    def has_perm(self, username, perm, path=None):
        return True

    def get_perms(self, username):
        return "elradfmwMT"

    def get_msg_login(self, username):
        return "Bienvenue."

    def get_msg_quit(self, username):
        return "Au revoir."


logging.disable(logging.CRITICAL)
dossier = sys.argv[1]
adresse = sys.argv[2] if len(sys.argv) > 2 else "127.0.0.1"
port = int(sys.argv[3]) if len(sys.argv) > 3 else 21
FTPHandler.authorizer = ToutAccepter(dossier)
serveur = FTPServer((adresse, port), FTPHandler)
print("FTP prêt sur %s:%d" % (adresse, port), flush=True)
serveur.serve_forever()

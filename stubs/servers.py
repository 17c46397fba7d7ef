#!/usr/bin/python3
"""Stand-in for the FTP and web servers the program talks to: the user's own gallery server, the
program server (its address comes encrypted in checkfile/pal.txt), the report servers and the
pop-up page. FTP is Debian's pyftpdlib on port 21, the web is Python's own http.server --cgi on
port 80, both on this machine; the .example names are mapped to 127.0.0.1 in /etc/hosts.
Everything lives under $EASYPAL_STUB (default /tmp/easypal-stub)/www, which both servers share,
so an uploaded file is at once on the web. Runs until it is stopped."""
import hashlib
import os
import shutil
import subprocess
import sys

from pyftpdlib.authorizers import DummyAuthorizer
from pyftpdlib.handlers import FTPHandler
from pyftpdlib.servers import FTPServer

HERE = os.path.dirname(os.path.abspath(__file__))
ROOT = os.environ.get("EASYPAL_STUB") or "/tmp/easypal-stub"
WWW = os.path.join(ROOT, "www")
HOSTS = ["server.example", "reports.example", "reports2.example", "www.popup.example"]
# name, password, home (under www), what the program knows them by
ACCOUNTS = [("me", "mypass", "user"),        # the user's own server: Init.cfg / TextBox2..4
            ("easy", "easypass", "easy"),    # the program server: pal.txt
            ("report", "report", ""),        # Report_FTP, ftp://reports.example/report/
            ("report2", "report2", "")]      # Report_FTP2, ftp://reports2.example/report2/
PAL_PASSWORD = "PASSWORD_PLACEHOLDER"        # what Check_EasyPal_Server decrypts pal.txt with


def map_hosts():
    try:
        with open("/etc/hosts") as f:
            known = f.read().split()
        with open("/etc/hosts", "a") as f:
            for host in HOSTS:
                if host not in known:
                    f.write("127.0.0.1 %s\n" % host)
    except OSError as e:
        print("servers: cannot map names in /etc/hosts:", e, file=sys.stderr)


def encrypt(text, password):
    """The command-file and pal.txt format: AES-256-CBC, key and IV from PBKDF2-SHA1."""
    salt = "saltは必ず8バイト以上".encode("utf-8")
    derived = hashlib.pbkdf2_hmac("sha1", password.encode("utf-8"), salt, 1000, 48)
    return subprocess.run(["openssl", "enc", "-aes-256-cbc", "-K", derived[:32].hex(),
                           "-iv", derived[32:].hex()], input=text.encode("utf-8"),
                          stdout=subprocess.PIPE, check=True).stdout


def write(path, data):
    os.makedirs(os.path.dirname(path), exist_ok=True)
    with open(path, "wb") as f:
        f.write(data if isinstance(data, bytes) else data.encode("utf-8"))


def lay_out():
    for _, _, home in ACCOUNTS:
        os.makedirs(os.path.join(WWW, home), exist_ok=True)
    for folder in ("report", "report2", "user/gallery"):
        os.makedirs(os.path.join(WWW, folder), exist_ok=True)
    pal = "ftp://server.example/\r\neasy\r\neasypass\r\nhttp://server.example/easy/\r\n"
    write(os.path.join(WWW, "checkfile", "pal.txt"), encrypt(pal, PAL_PASSWORD))
    write(os.path.join(WWW, "checkfile", "post.txt"), "1")
    if not os.path.exists(os.path.join(WWW, "checkfile", "folder.txt")):
        write(os.path.join(WWW, "checkfile", "folder.txt"), "10")
    shutil.copyfile(os.path.join(HERE, "..", "src", "Resources", "checknew.jpg"),
                    os.path.join(WWW, "easy", "ok.jpg"))
    write(os.path.join(WWW, "easypal", "popup.html"),
          "<html><body><h1>EasyPal pop-up test</h1></body></html>\n")
    for name in ("report.cgi", "report2.cgi"):
        target = os.path.join(WWW, "cgi-bin", name)
        os.makedirs(os.path.dirname(target), exist_ok=True)
        shutil.copyfile(os.path.join(HERE, "report.cgi"), target)
        os.chmod(target, 0o755)


def main():
    map_hosts()
    lay_out()
    web = subprocess.Popen([sys.executable, "-m", "http.server", "--cgi", "--bind", "127.0.0.1",
                            "80"], cwd=WWW)
    authorizer = DummyAuthorizer()
    for name, password, home in ACCOUNTS:
        authorizer.add_user(name, password, os.path.join(WWW, home), perm="elradfmwMT")
    handler = FTPHandler
    handler.authorizer = authorizer
    handler.passive_ports = range(60000, 60200)
    try:
        FTPServer(("127.0.0.1", 21), handler).serve_forever()
    finally:
        web.terminate()


if __name__ == "__main__":
    main()

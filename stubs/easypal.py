#!/usr/bin/python3
"""Stand-in for the SSTV modem program (EasyPal) that the front end watches and drives.

It keeps the folders that program keeps under the user's application data, "receives" a file
given on the command line the way that program leaves it for the front end, and "runs" its main
window, whose title the user32 stand-in (stubs/user32.c) finds, showing the messages sent to it.

  easypal.py folders                          make EasyPal/Transient, Autosave and AutosaveTX
  easypal.py receive FILE --call C --snr S    hybrid reception: de_C-NAME (and image1 for a
                                              picture) in Transient, then the tod line
  easypal.py normal FILE --call C --snr S     normal mode: the todo line in Transient, then
                                              C.cmd in Autosave
  easypal.py sent FILE                        a command file sent, dropped into AutosaveTX
  easypal.py run --call C [--hybrid]          show the window "EasyPal - C - Ver:07/OCT/2014  "
                                              (with "- HYBRID TX ") until stopped
"""
import argparse
import os
import shutil
import signal
import sys
import time

STUB = os.environ.get("EASYPAL_STUB") or "/tmp/easypal-stub"


def app_data():
    # Mono's Environment.SpecialFolder.ApplicationData on Linux
    return os.environ.get("XDG_CONFIG_HOME") or os.path.join(os.path.expanduser("~"), ".config")


def folder(name):
    path = os.path.join(app_data(), "EasyPal", name)
    os.makedirs(path, exist_ok=True)
    return path


def write_line(path, line):
    # The front end reacts to the file being created, so an old one goes first, long enough
    # before for a watcher that polls to see it gone.
    if os.path.exists(path):
        os.remove(path)
        time.sleep(2)
    with open(path, "w", newline="\r\n") as f:
        f.write(line + "\n")


def receive(args):
    transient = folder("Transient")
    name = os.path.basename(args.file)
    saved = "de_%s-%s" % (args.call, name)
    shutil.copyfile(args.file, os.path.join(transient, saved))
    if name.lower().endswith((".jpg", ".jp2")):
        shutil.copyfile(args.file, os.path.join(transient, "image1"))
    # The tod line comes last, as from the real program, once the files are settled.
    time.sleep(2)
    # The SNR is the six characters that stand ten from the line's end.
    write_line(os.path.join(transient, "tod"),
               "PUT Dummy%s+++ %6s ok." % (saved, args.snr + "dB"))


def normal(args):
    transient, autosave = folder("Transient"), folder("Autosave")
    saved = "%s.cmd" % args.call
    # The sender's call stands between the first "-" and ".cmd+", the SNR after " -".
    write_line(os.path.join(transient, "todo"), "PUT Dummy-%s+++ -%sdB  " % (saved, args.snr))
    time.sleep(2)
    shutil.copyfile(args.file, os.path.join(autosave, saved))


def sent(args):
    shutil.copyfile(args.file, os.path.join(folder("AutosaveTX"), os.path.basename(args.file)))


def run(args):
    os.makedirs(STUB, exist_ok=True)
    title = "EasyPal - %s - Ver:07/OCT/2014  " % args.call + ("- HYBRID TX " if args.hybrid else "")
    window, log = os.path.join(STUB, "window"), os.path.join(STUB, "messages.log")
    with open(window, "w") as f:
        f.write(title)
    open(log, "w").close()
    signal.signal(signal.SIGTERM, lambda *_: sys.exit(0))
    print("window shown: %r" % title, flush=True)
    try:
        seen = 0
        while True:
            with open(log) as f:
                lines = f.readlines()
            for line in lines[seen:]:
                print("message:", line.strip(), flush=True)
            seen = len(lines)
            time.sleep(0.2)
    finally:
        os.remove(window)


def main():
    parser = argparse.ArgumentParser(description="Stand-in for the SSTV program EasyPal")
    sub = parser.add_subparsers(dest="command", required=True)
    sub.add_parser("folders")
    for command in ("receive", "normal"):
        p = sub.add_parser(command)
        p.add_argument("file")
        p.add_argument("--call", required=True)
        p.add_argument("--snr", default="12")
    sub.add_parser("sent").add_argument("file")
    p = sub.add_parser("run")
    p.add_argument("--call", required=True)
    p.add_argument("--hybrid", action="store_true")
    args = parser.parse_args()
    for name in ("Transient", "Autosave", "AutosaveTX"):
        folder(name)
    {"folders": lambda a: None, "receive": receive, "normal": normal, "sent": sent,
     "run": run}[args.command](args)


if __name__ == "__main__":
    main()

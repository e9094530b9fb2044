#!/usr/bin/env python3
"""Builds the language database lang.db that SysLang.ClsLangWorker reads.

Source: every *.tsv file in this folder, one unit path a line:
    path<TAB>English<TAB>Simplified Chinese
path is the GetUnit(...) segments joined by '/', e.g. controls/ctlmonitor/msgs/006.
Blank lines and lines starting with '#' are skipped. Names are stored in lower case
(lookups are case-insensitive). A malformed line or a path given twice stops the build.

Usage: make_lang_db.py OUTPUT_DB   (the build writes obj/.../lang.db, copied to <OutDir>/Data/lang.db)
"""
import glob
import os
import sqlite3
import sys

LANGS = [(0, "EN", "English"), (1, "CN_S", "简体中文")]


def fail(msg):
    sys.stderr.write("make_lang_db: error: %s\n" % msg)
    sys.exit(1)


def read_sources(folder):
    entries = {}
    files = sorted(glob.glob(os.path.join(folder, "*.tsv")))
    if not files:
        fail("no *.tsv files in %s" % folder)
    for path in files:
        with open(path, encoding="utf-8-sig") as fh:
            for no, line in enumerate(fh, 1):
                line = line.rstrip("\r\n")
                where = "%s:%d" % (os.path.basename(path), no)
                if not line.strip() or line.startswith("#"):
                    continue
                fields = line.split("\t")
                if len(fields) != 3:
                    fail("%s: expected path<TAB>English<TAB>Chinese, got %d field(s): %r" % (where, len(fields), line))
                segments = fields[0].lower().split("/")
                if any(s == "" or s != s.strip() for s in segments):
                    fail("%s: bad unit path %r" % (where, fields[0]))
                key = tuple(segments)
                if key in entries:
                    fail("%s: duplicate path %r (first in %s)" % (where, fields[0], entries[key][2]))
                entries[key] = (fields[1], fields[2], where)
    return entries


def build(entries, out_path):
    tmp = out_path + ".tmp"
    if os.path.exists(tmp):
        os.remove(tmp)
    db = sqlite3.connect(tmp)
    db.executescript(
        "create table langs(lang_id INTEGER PRIMARY KEY, lang_name TEXT, lang_desc TEXT);"
        "create table units(unit_id INTEGER PRIMARY KEY, unit_name TEXT, parent_unit_id INTEGER);"
        "create table dicts(lang_id INTEGER, unit_id INTEGER, dict_text TEXT, PRIMARY KEY(lang_id, unit_id));")
    db.executemany("insert into langs values(?,?,?)", LANGS)
    ids = {(): 0}
    for key, (en, cn, _) in entries.items():
        for depth in range(1, len(key) + 1):
            if key[:depth] not in ids:
                ids[key[:depth]] = len(ids)
                db.execute("insert into units values(?,?,?)", (ids[key[:depth]], key[depth - 1], ids[key[:depth - 1]]))
        db.executemany("insert into dicts values(?,?,?)", [(0, ids[key], en), (1, ids[key], cn)])
    db.commit()
    db.close()
    os.replace(tmp, out_path)
    return len(ids) - 1


def main():
    if len(sys.argv) != 2:
        fail("usage: make_lang_db.py OUTPUT_DB")
    here = os.path.dirname(os.path.abspath(__file__))
    out_path = os.path.abspath(sys.argv[1])
    entries = read_sources(here)
    os.makedirs(os.path.dirname(out_path), exist_ok=True)
    units = build(entries, out_path)
    print("make_lang_db: %d texts, %d units -> %s" % (len(entries), units, out_path))


if __name__ == "__main__":
    main()

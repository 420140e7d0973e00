#!/usr/bin/env python3
"""Makes efx.dt and es.dt, the empty Effects Manager (.efx) and effects sort (.esr) files that
FXGEN copies. They are SQLite files laid out as the OleDb stand-in (stubs/OleDb) lays out the
program's Jet DDL: TEXT(n), INTEGER and MONEY stay as written (a TEXT(n) column refuses a longer
text, as Jet's does), a COUNTER key becomes INTEGER PRIMARY KEY AUTOINCREMENT. efx.dt is what
DbManagement.createEffectsDatabase makes through the stand-in, with the version row
(currentEMFileVersion) in FILEINFO.
Run: python3 make_templates.py (writes beside this script)."""
import os
import re
import sqlite3

HERE = os.path.dirname(os.path.abspath(__file__))
EFFECTS = [("CAL", "INTEGER"), ("EFFECTTYPE", "TEXT(255)"), ("PFT", "INTEGER"), ("DUR", "INTEGER"),
           ("EFFECTDESCRIPTION", "TEXT(255)"), ("REF", "TEXT(255)"), ("MFG", "TEXT(255)"),
           ("MAGAZINE", "TEXT(255)"), ("PRICE1", "MONEY"), ("PRICE2", "MONEY"), ("PRICE3", "MONEY"),
           ("CUSTOM1", "TEXT(255)"), ("CUSTOM2", "TEXT(255)"), ("VISUALREFERENCE", "TEXT(255)"),
           ("CAMERA", "TEXT(255)"), ("BEAM", "TEXT(255)"), ("PICTURELINK", "TEXT(255)"),
           ("VIDEOLINK", "TEXT(255)")]


def column(name, kind):
    size = re.fullmatch(r"TEXT\((\d+)\)", kind)
    return "[%s] %s" % (name, kind) + (" CHECK (length([%s]) <= %s)" % (name, size.group(1)) if size else "")


def make(name, statements):
    path = os.path.join(HERE, name)
    if os.path.exists(path):
        os.remove(path)
    db = sqlite3.connect(path)
    for sql in statements:
        db.execute(sql)
    db.commit()
    db.close()


make("efx.dt", ["CREATE TABLE FILEINFO (%s)" % column("VERSION", "TEXT(10)"),
                "CREATE TABLE EFFECTS ([ID] INTEGER PRIMARY KEY AUTOINCREMENT)"]
     + ["ALTER TABLE EFFECTS ADD COLUMN " + column(*c) for c in EFFECTS]
     + ["INSERT INTO FILEINFO (VERSION) VALUES ('1.4')"])

# One sort rank per EFFECTS column: 0 = not sorted, |v| = rank, v > 0 ascending, v < 0 descending.
make("es.dt", ["CREATE TABLE EFFECTSSORTS ([ID] INTEGER PRIMARY KEY AUTOINCREMENT, " + column("NAME", "TEXT(255)")
               + "".join(", [%s] INTEGER NOT NULL DEFAULT 0" % name for name, _ in EFFECTS) + ")"])

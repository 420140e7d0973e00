#!/usr/bin/env python3
"""Writes studio.csc in the layout ColorSchema.saveSchema writes and loadSchema reads: an Int16
colour count, per colour a length-prefixed name and bytes R, G, B; an Int16 style count, per
style a length-prefixed name and an Int32 flag (little-endian, as BinaryWriter)."""
import struct

COLORS = [
    ("TreeViewBackColor", (255, 255, 255)), ("TreeViewBackColor2", (240, 240, 240)),
    ("TreeViewBordercolor", (128, 128, 128)), ("TreeViewLineColor", (160, 160, 160)),
    ("TreeViewNodeForeColor", (0, 0, 0)), ("TreeViewNodeExBackColor", (255, 255, 255)),
    ("TreeViewNodeExpForeColor", (0, 0, 0)), ("TreeViewNodeExpBorderColor", (128, 128, 128)),
    ("PIForeColor", (0, 0, 0)), ("PIBackColor", (255, 255, 255)),
    ("PICategoryLineColor", (64, 64, 64)), ("PILineColor", (224, 224, 224)),
    ("PIHelpBackColor", (240, 240, 240)),
]
# Enum-typed styles take 0, the first member; distances are pixels; 1/0 are True/False.
STYLES = [
    ("TreeViewBackStyle", 0), ("TreeViewBorderStyle", 0), ("TreeViewLineStyle", 0),
    ("TreeViewNodeHDistance", 2), ("TreeViewNodeVDistance", 2), ("TreeViewSubItemIndicator", 0),
    ("PIPreDefinedVisualThemes", 0), ("PIHelpVisible", 1), ("PIToolBarStyle", 0),
]

def name(s):
    b = s.encode("utf-8")
    return bytes([len(b)]) + b

out = struct.pack("<h", len(COLORS))
for n, rgb in COLORS:
    out += name(n) + bytes(rgb)
out += struct.pack("<h", len(STYLES))
for n, flag in STYLES:
    out += name(n) + struct.pack("<i", flag)
open("studio.csc", "wb").write(out)

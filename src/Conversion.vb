''' <summary>
''' Converts packed integer colors. intToHex writes the low byte first, as two uppercase hex digits
''' per byte, so &amp;H123456 gives "563412". reverseColor swaps the low and high bytes, giving
''' &amp;H563412.
''' </summary>
Module Conversion
    Public Function intToHex(ByVal i As Integer) As String
        Dim r, g, b As Integer
        r = (i \ 65536) Mod 256
        g = (i \ 256) Mod 256
        b = (i) Mod 256
        Dim rs, gs, bs As String
        rs = UCase(Hex(b))
        If rs.Length < 2 Then rs = "0" & rs
        gs = UCase(Hex(g))
        If gs.Length < 2 Then gs = "0" & gs
        bs = UCase(Hex(r))
        If bs.Length < 2 Then bs = "0" & bs

        Return rs & gs & bs
    End Function
    Public Function reverseColor(ByVal i As Integer)
        Dim r, g, b As Integer
        r = (i \ 65536) Mod 256
        g = (i \ 256) Mod 256
        b = (i) Mod 256
        reverseColor = r + g * 256 + b * 65536
    End Function

End Module

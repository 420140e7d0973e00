''' <summary>
''' Splits a millisecond count into hours, minutes, seconds and 33 ms frames; toTime ignores the
''' instance it is called on and returns a new TimeOp holding the pieces and the original count.
''' </summary>
Public Class TimeOp
    Public hh As Byte
    Public mm As Byte
    Public ss As Byte
    Public ff As Byte
    Public milliseconds As Integer

    Public Function toTime(ByVal Tmilliseconds As Integer) As TimeOp
        Dim rem1, rem2 As Integer
        Dim hourTmp, minuteTmp, secondTmp, frameTmp As Byte
        Dim time As TimeOp

        rem1 = Tmilliseconds
        hourTmp = rem1 \ 3600000
        rem2 = rem1 - (hourTmp * 3600000)
        minuteTmp = rem2 \ 60000
        rem1 = rem2 - (minuteTmp * 60000)
        secondTmp = rem1 \ 1000
        rem2 = rem1 - (secondTmp * 1000)
        ' For example, 3723456 ms gives 1 h, 2 min, 3 s and 456 \ 33 = 13 frames. An hour count
        ' above 255 does not fit a Byte, and the conversion throws.
        frameTmp = rem2 \ 33

        time = New TimeOp

        time.hh = hourTmp
        time.mm = minuteTmp
        time.ss = secondTmp
        time.ff = frameTmp

        time.milliseconds = Tmilliseconds
        Return time

    End Function
End Class

''' <summary>
''' Converts between strings and bytes in the code page given by number; GetEncoding throws when
''' that code page is not available.
''' </summary>
Module encoding
    Public Function ConvertToEncoding(ByVal text As String, ByVal codepage As Integer) As Byte()
        Dim en As System.Text.Encoding = System.Text.Encoding.GetEncoding(codepage)
        Return en.GetBytes(text)
    End Function
    Public Function convertFromEncoding(ByVal bytes As Byte(), ByVal codepage As Integer) As String
        Dim en As System.Text.Encoding = System.Text.Encoding.GetEncoding(codepage)
        Return en.GetString(bytes)
    End Function
End Module

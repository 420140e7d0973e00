Module encoding
    ''' <summary>
    ''' Returns the text encoded in the given codepage. An unknown codepage makes GetEncoding throw.
    ''' </summary>
    Public Function ConvertToEncoding(ByVal tet As String, ByVal codepage As Integer) As Byte()
        Dim privateText As String
        Dim bytes As Byte()
        Dim en As System.Text.Encoding = System.Text.Encoding.GetEncoding(codepage)
        Dim i As Integer
        bytes = en.GetBytes(tet)
        For i = 0 To bytes.Length - 1
            privateText += CType(bytes(i), String)
        Next
        Return bytes
    End Function
    ''' <summary>
    ''' Use the codepage the bytes were produced with, or the text will not round-trip.
    ''' </summary>
    Public Function convertFromEncoding(ByVal bytes As Byte(), ByVal codepage As Integer) As String
        Dim en As System.Text.Encoding = System.Text.Encoding.GetEncoding(codepage)
        Dim text As String = en.GetString(bytes)
        Return text
    End Function
End Module

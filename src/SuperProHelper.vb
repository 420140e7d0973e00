''' <summary>
''' Declares native entry points in sx32w.dll, each taking a byte packet first and returning a Short
''' status, plus module-wide byte buffers shared by every caller.
''' </summary>
Module SuperProHelper
    Public Const SPRO_APIPACKET_SIZE As Integer = 4112
    ''' <summary>
    ''' dataQuery uses this as its upper bound, so it holds 17 bytes.
    ''' </summary>
    Public Const DATAQUERY_SIZE As Integer = 16
    ''' <summary>
    ''' Inclusive VB bounds give 4113 bytes, indices 0 to 4112.
    ''' </summary>
    Public ApiPack(SPRO_APIPACKET_SIZE) As Byte
    ''' <summary>
    ''' ApiPackSize is ByRef, letting the library write a size back.
    ''' </summary>
    Declare Function RNBOsproFormatPacket Lib "sx32w.dll" (ByVal packet() As Byte, ByRef ApiPackSize As Integer) As Short

    Declare Function RNBOsproInitialize Lib "sx32w.dll" (ByVal packet() As Byte) As Short

    Declare Function RNBOsproFindFirstUnit Lib "sx32w.dll" (ByVal packet() As Byte, ByVal developerID As Integer) As Short

    Declare Function RNBOsproRead Lib "sx32w.dll" (ByVal packet() As Byte, ByVal address As Integer, ByRef data As Integer) As Short

    Declare Function RNBOsproQuery Lib "sx32w.dll" (ByVal packet() As Byte, ByVal address As Short, ByVal queryString() As Byte, ByVal response() As Byte, ByRef response32 As Long, ByVal length As Short) As Short

    Declare Function RNBOsproWrite Lib "sx32w.dll" (ByVal packet() As Byte, ByVal wPass As Integer, ByVal address As Short, ByVal data As Integer, ByVal accessCode As Byte) As Short

    Declare Function RNBOsproDecrement Lib "sx32w.dll" (ByVal packet() As Byte, ByVal wPass As Integer, ByVal address As Short) As Short

    ' global variables
    Public dataQuery(DATAQUERY_SIZE) As Byte

End Module

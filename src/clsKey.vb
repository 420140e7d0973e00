' Checks that a hardware security key answers expected challenge data, and closes frmMain when the
' key is missing, answers wrongly or reports the wrong mode. Construction runs checkKeyVersion,
' which tries the "52" layout and then the "51" layout, each time formatting the SuperProHelper
' packet, initializing it and finding the first unit before calling QueryKey. The chosen
' VersionStrHex selects a counter cell, an algorithm cell and one of seven query tables, all kept
' in fields that QueryKey and the counter routines read. QueryKey turns a hex query from the
' active table into bytes with StringToQuery, sends them to the algorithm cell, turns the reply
' back into hex with QueryToString and compares it with the table. Detect reads cell 8, compares
' it with manualSwitch, and then runs QueryKey again.
Option Strict On
Option Explicit On 
Imports Microsoft.VisualBasic

''' <summary>
''' Each instance holds its own tables, cell numbers and version string, so every new instance
''' repeats the full detection; SuperProHelper.ApiPack is the one value passed to all key calls.
''' </summary>
Public Class clsKey

    '''' Supporting Declarations
    Private msgstring As String

    ''' <summary>
    ''' One challenge with its expected reply, both held as 8-character hex strings.
    ''' </summary>
    Private Structure TQueryPair
        Public Query As String
        ''' <summary>
        ''' Compared verbatim with QueryToString output, so it must be uppercase with two digits per
        ''' byte to match.
        ''' </summary>
        Public response As String
    End Structure

    ''' <summary>
    ''' Hex digit lookup for StringToQuery: InStr returns a 1-based position, so subtracting 1 gives
    ''' the digit value, for example "B" is at position 12 and yields 11; lowercase or non-hex
    ''' characters give -1.
    ''' </summary>
    Private Const ValidStr As String = "0123456789ABCDEF"

    ' Tables used by QueryTableKey methods
    Private QueryTable40(25) As TQueryPair
    ''' <summary>
    ''' Each table is declared with upper bound 25, giving slots 0 to 25; the InitQueryTable methods
    ''' fill only slots 1 to 25 and leave slot 0 empty.
    ''' </summary>
    Private QueryTable50(25) As TQueryPair
    Private QueryTable51(25) As TQueryPair
    Private QueryTable52(25) As TQueryPair
    Private QueryTable60(25) As TQueryPair
    Private QueryTable61(25) As TQueryPair
    Private QueryTable62(25) As TQueryPair

    Private devID As Integer
    ''' <summary>
    ''' Status of the most recent setup call; the setup paths treat any value above zero as failure,
    ''' and QueryKey and DecrementDemoCntrToZero declare locals of the same name that hide this
    ''' field.
    ''' </summary>
    Private ResultCode As Integer

    ''' <summary>
    ''' Status returned by the latest decrement call, written by both decrement routines.
    ''' </summary>
    Private DemoCntrResultCode As Integer
    ''' <summary>
    ''' Counter value read back by DecrementDemoCntr right after its decrement.
    ''' </summary>
    Private DemoCntrValue As Integer
    ''' <summary>
    ''' Selects the layout: "40", "50", "51", "52", "60", "61" or "62" each pick a table and a cell
    ''' pair; it starts as Nothing, which the constructor tests for.
    ''' </summary>
    Private VersionStrHex As String

    ''' <summary>
    ''' Passed to every decrement call; the constructor, checkKeyVersion and EraseAllDemoCntr all
    ''' set it to the same value before use.
    ''' </summary>
    Private WritePass As Integer
    Private Pass1 As Integer
    Private NotifyUserFlag As Boolean

    ' Added 3/05/01
    Private manualSwitch As Boolean = False

    ''' <summary>
    ''' Cell holding the active layout's counter; every layout pairs it with AlgoAddr one cell
    ''' higher, and the pairs step by 8, from 11/12 up to 59/60.
    ''' </summary>
    Private CntrAddr As Integer
    ''' <summary>
    ''' Cell handed to the key's query call, so it must belong to the same layout as the table
    ''' QueryKey reads.
    ''' </summary>
    Private AlgoAddr As Integer
    Private ManualModeAddr As Integer
    ''' <summary>
    ''' Query input buffer with indices 0 to 16; StringToQuery fills only the first four bytes from
    ''' an 8-character hex string.
    ''' </summary>
    Private Datain(16) As Byte
    ''' <summary>
    ''' Reply buffer filled by the query call; QueryToString reads only bytes 0 to 3.
    ''' </summary>
    Private Dataout(16) As Byte
    ''' <summary>
    ''' Picks the key layout by trial: it sets up the "52" layout, checks for the key with one
    ''' retry, and runs QueryKey; on failure it switches to "51" and repeats the whole setup before
    ''' a second QueryKey. Each fatal path shows a message, closes frmMain and returns, leaving
    ''' VersionStrHex at the layout last tried.
    ''' </summary>
    Public Sub checkKeyVersion()
        Randomize() 'Initialize the VB Random Number Generator (used for choosing the query pair)
        WritePass = 12040

        ' The "52" layout is tried first, with cells 35 and 36 and its table filled before any
        ' query is sent.
        VersionStrHex = "52"
        CntrAddr = 35
        AlgoAddr = 36
        InitQueryTable52()

        ' Format, initialize and find-first-unit must run in this order before any read, decrement
        ' or query; the same three steps recur before every query session in this class.
        ResultCode = SuperProHelper.RNBOsproFormatPacket(SuperProHelper.ApiPack, 4096)

        If (ResultCode > 0) Then
            MsgBox("Failed to initialize program security...Exiting", MsgBoxStyle.Critical, "Error")
            frmMain.Close()
            Exit Sub
        End If

        ResultCode = SuperProHelper.RNBOsproInitialize(SuperProHelper.ApiPack)

        If (ResultCode > 0) Then
            MsgBox("Failed to initialize program security...Exiting", MsgBoxStyle.Critical, "Error")
            frmMain.Close()
            Exit Sub
        End If

        ResultCode = SuperProHelper.RNBOsproFindFirstUnit(SuperProHelper.ApiPack, &HBE73)

        ' If no unit is found, the modal message gives the user time to attach the key, and the
        ' search then runs exactly once more before giving up.
        If (ResultCode > 0) Then
            MsgBox("Please attach security key to parallel port.", MsgBoxStyle.Critical, "Security Error")
            ResultCode = SuperProHelper.RNBOsproFindFirstUnit(SuperProHelper.ApiPack, &HBE73)
            If (ResultCode > 0) Then
                MsgBox("(A) Security key required. Show Director exiting...", MsgBoxStyle.Critical, "Security Violation")
                frmMain.Close()
                Exit Sub
            End If
        End If

        ' A failed query on the "52" layout falls back to "51" with cells 27 and 28; the packet is
        ' formatted and initialized again before the second attempt.
        If Not QueryKey() Then
            VersionStrHex = "51"
            CntrAddr = 27
            AlgoAddr = 28
            InitQueryTable51()

            ResultCode = SuperProHelper.RNBOsproFormatPacket(SuperProHelper.ApiPack, 4096)

            If (ResultCode > 0) Then
                MsgBox("Failed to initialize program security...Exiting", MsgBoxStyle.Critical, "Error")
                frmMain.Close()
                Exit Sub
            End If

            ResultCode = SuperProHelper.RNBOsproInitialize(SuperProHelper.ApiPack)

            If (ResultCode > 0) Then
                MsgBox("Failed to initialize program security...Exiting", MsgBoxStyle.Critical, "Error")
                frmMain.Close()
                Exit Sub
            End If

            ResultCode = SuperProHelper.RNBOsproFindFirstUnit(SuperProHelper.ApiPack, &HBE73)

            If (ResultCode > 0) Then
                MsgBox("Please attach security key to parallel port.", MsgBoxStyle.Critical, "Security Error")
                ResultCode = SuperProHelper.RNBOsproFindFirstUnit(SuperProHelper.ApiPack, &HBE73)
                If (ResultCode > 0) Then
                    MsgBox("(B) Security key required. Show Director exiting...", MsgBoxStyle.Critical, "Security Violation")
                    frmMain.Close()
                    Exit Sub
                End If
            End If
            ' Both layouts have failed their query at this point, so the program closes.
            If Not QueryKey() Then
                MsgBox("(C) Security key required. Show Director exiting...", MsgBoxStyle.Critical, "Security Violation")
                frmMain.Close()
                Exit Sub
            End If
        End If

    End Sub

    ''' <summary>
    ''' Reads the counter at CntrAddr and decrements it until a read returns zero or less; for
    ''' example, a starting value of 3 takes three decrements and four reads. The loop ends only
    ''' when the value read back drops to zero or below.
    ''' </summary>
    Private Sub DecrementDemoCntrToZero()
        Dim Value As Integer
        Dim ResultCode As Integer
        ResultCode = SuperProHelper.RNBOsproRead(SuperProHelper.ApiPack, CntrAddr, Value)
        Do While Value > 0
            DemoCntrResultCode = SuperProHelper.RNBOsproDecrement(SuperProHelper.ApiPack, WritePass, CShort(CntrAddr))
            SuperProHelper.RNBOsproRead(SuperProHelper.ApiPack, CntrAddr, Value)
        Loop
    End Sub

    ''' <summary>
    ''' Runs DecrementDemoCntrToZero on each of the seven layouts in turn, filling every table along
    ''' the way. It overwrites CntrAddr and AlgoAddr and leaves them at 59 and 60, so a caller that
    ''' needs the detected layout must save and restore them, as New does.
    ''' </summary>
    Private Sub EraseAllDemoCntr()
        WritePass = 12040

        CntrAddr = 11
        AlgoAddr = 12
        InitQueryTable40()
        DecrementDemoCntrToZero()

        CntrAddr = 19
        AlgoAddr = 20
        InitQueryTable50()
        DecrementDemoCntrToZero()

        CntrAddr = 27
        AlgoAddr = 28
        InitQueryTable51()
        DecrementDemoCntrToZero()

        CntrAddr = 35
        AlgoAddr = 36
        InitQueryTable52()
        DecrementDemoCntrToZero()

        CntrAddr = 43
        AlgoAddr = 44
        InitQueryTable60()
        DecrementDemoCntrToZero()

        CntrAddr = 51
        AlgoAddr = 52
        InitQueryTable61()
        DecrementDemoCntrToZero()

        CntrAddr = 59
        AlgoAddr = 60
        InitQueryTable62()
        DecrementDemoCntrToZero()

    End Sub

    ''' <summary>
    ''' Runs layout detection, re-selects the detected cell pair and table, repeats the key setup,
    ''' zeroes every layout's counter, and requires one more successful QueryKey before returning
    ''' normally.
    ''' </summary>
    Public Sub New()

        Dim Count As Integer
        Dim errMsg As String

        Randomize() 'Initialize the VB Random Number Generator (used for choosing the query pair)
        WritePass = 12040

        ' The field has no initializer, so it is Nothing here, and Nothing = "" is True in Visual
        ' Basic; checkKeyVersion therefore always runs from New.
        If VersionStrHex = "" Then
            checkKeyVersion()
        End If

        ' Maps the version string to its cell pair and table; coming from checkKeyVersion, only
        ' "52" or "51" can reach this chain, so the other branches serve the fixed layout pairs.
        If VersionStrHex = "40" Then
            CntrAddr = 11
            AlgoAddr = 12
            InitQueryTable40()
        ElseIf VersionStrHex = "50" Then
            CntrAddr = 19
            AlgoAddr = 20
            InitQueryTable50()
        ElseIf VersionStrHex = "51" Then
            CntrAddr = 27
            AlgoAddr = 28
            InitQueryTable51()
        ElseIf VersionStrHex = "52" Then
            CntrAddr = 35
            AlgoAddr = 36
            InitQueryTable52()
        ElseIf VersionStrHex = "60" Then
            CntrAddr = 43
            AlgoAddr = 44
            InitQueryTable60()
        ElseIf VersionStrHex = "61" Then
            CntrAddr = 51
            AlgoAddr = 52
            InitQueryTable61()
        ElseIf VersionStrHex = "62" Then
            CntrAddr = 59
            AlgoAddr = 60
            InitQueryTable62()
        End If

        ' The setup sequence runs again before the counters are touched, using the same
        ' exit-on-failure handling as checkKeyVersion.
        ResultCode = SuperProHelper.RNBOsproFormatPacket(SuperProHelper.ApiPack, 4096)

        If (ResultCode > 0) Then
            MsgBox("Failed to initialize program security...Exiting", MsgBoxStyle.Critical, "Error")
            frmMain.Close()
            Exit Sub
        End If

        ResultCode = SuperProHelper.RNBOsproInitialize(SuperProHelper.ApiPack)

        If (ResultCode > 0) Then
            MsgBox("Failed to initialize program security...Exiting", MsgBoxStyle.Critical, "Error")
            frmMain.Close()
            Exit Sub
        End If

        ResultCode = SuperProHelper.RNBOsproFindFirstUnit(SuperProHelper.ApiPack, &HBE73)

        ' Same single retry as in checkKeyVersion: the message box lets the user attach the key
        ' before the second search.
        If (ResultCode > 0) Then
            MsgBox("Please attach security key to parallel port.", MsgBoxStyle.Critical, "Security Error")
            ResultCode = SuperProHelper.RNBOsproFindFirstUnit(SuperProHelper.ApiPack, &HBE73)
            If (ResultCode > 0) Then
                MsgBox("Security key required. Show Director exiting...", MsgBoxStyle.Critical, "Security Violation")
                frmMain.Close()
                Exit Sub
            End If
        End If

        ' Count and y keep the detected cells because EraseAllDemoCntr leaves CntrAddr and
        ' AlgoAddr at 59 and 60; for the "52" layout, 35 and 36 are saved, overwritten during the
        ' erase, and then restored so QueryKey queries cell 36.
        Count = CntrAddr
        Dim y = AlgoAddr
        EraseAllDemoCntr()
        CntrAddr = Count
        AlgoAddr = y

        ' Final gate after the counters are erased: a failed query closes frmMain with a message
        ' about an inactive key.
        If Not QueryKey() Then
            errMsg = "The dongle you are using is not active for the current software." & vbCrLf & "Please contact Sample Vendor via email at:" & vbCrLf & "support@vendor.example"
            MsgBox(errMsg, MsgBoxStyle.Critical, "Demo Expired")
            frmMain.Close()
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Decrements the counter at the current CntrAddr once, then reads the new value into
    ''' DemoCntrValue, so both fields reflect this one step.
    ''' </summary>
    Private Sub DecrementDemoCntr()
        DemoCntrResultCode = SuperProHelper.RNBOsproDecrement(SuperProHelper.ApiPack, WritePass, CShort(CntrAddr))
        SuperProHelper.RNBOsproRead(SuperProHelper.ApiPack, CntrAddr, DemoCntrValue)
    End Sub

    Public Function QueryKey() As Boolean
        'Checks data returned from dongle to make sure it matches valid
        'return data.
        '
        'Returns False if the data from the key does not match the 
        'expected data and True otherwise.
        Dim Count As Integer
        Dim Query As String
        Dim ResultStr As String
        Dim j As Byte
        Dim SHOWit As String
        Dim KeyResponse As String
        Dim ResultCode As Integer
        Dim i As Integer
        ' i first sets the limit of three attempts; a For loop evaluates its end value once on
        ' entry, so reusing i as the inner byte index below does not change the number of
        ' attempts.
        i = 3

        Count = 0
        For j = 1 To CByte(i)
            Dim QueryIdx As Integer
            ' Rnd returns values from 0 up to but not including 1, so Int(23 * Rnd()) gives 0 to
            ' 22; 0 is raised to 1, so QueryIdx falls in 1 to 22 and 1 is twice as likely as any
            ' other index. For example, Rnd = 0.5 gives 11.
            QueryIdx = CInt(Int(23 * Rnd()))
            If QueryIdx = 0 Then QueryIdx = 1

            ' The version string picks the table, and it must match AlgoAddr, because a query sent
            ' to one layout's cell is only answered as that layout's table expects.
            If VersionStrHex = "40" Then
                Query = QueryTable40(QueryIdx).Query
                ResultStr = QueryTable40(QueryIdx).response
            ElseIf VersionStrHex = "50" Then
                Query = QueryTable50(QueryIdx).Query
                ResultStr = QueryTable50(QueryIdx).response
            ElseIf VersionStrHex = "51" Then
                Query = QueryTable51(QueryIdx).Query
                ResultStr = QueryTable51(QueryIdx).response
            ElseIf VersionStrHex = "52" Then
                Query = QueryTable52(QueryIdx).Query
                ResultStr = QueryTable52(QueryIdx).response
            ElseIf VersionStrHex = "60" Then
                Query = QueryTable60(QueryIdx).Query
                ResultStr = QueryTable60(QueryIdx).response
            ElseIf VersionStrHex = "61" Then
                Query = QueryTable61(QueryIdx).Query
                ResultStr = QueryTable61(QueryIdx).response
            ElseIf VersionStrHex = "62" Then
                Query = QueryTable62(QueryIdx).Query
                ResultStr = QueryTable62(QueryIdx).response
            End If

            ' Turns the 8 hex characters into 4 bytes in Datain; for example, the pair "1A"
            ' becomes 1 * 16 + 10 = 26.
            StringToQuery(Query, Datain)

            ' The query runs on the algorithm cell, taking its input from Datain and writing the
            ' reply into Dataout.
            ResultCode = SuperProHelper.RNBOsproQuery(SuperProHelper.ApiPack, CShort(AlgoAddr), Datain, Dataout, 0, 8)

            For i = 0 To (Dataout.Length - 1)
                SHOWit = SHOWit + "," + CStr(Dataout(i))
            Next

            ' A status of 71 triggers the same format, initialize and find sequence used in setup;
            ' ResultCode then holds the find status, which decides whether the check below runs
            ' for this attempt.
            If ResultCode = 71 Then
                ResultCode = SuperProHelper.RNBOsproFormatPacket(SuperProHelper.ApiPack, 4096)
                ResultCode = SuperProHelper.RNBOsproInitialize(SuperProHelper.ApiPack)
                ResultCode = SuperProHelper.RNBOsproFindFirstUnit(SuperProHelper.ApiPack, &HBE73)
            End If
            If ResultCode = 0 Then
                ' Cleared first because QueryToString appends to its ByRef argument rather than
                ' replacing it.
                KeyResponse = ""
                Call QueryToString(Dataout, KeyResponse)

                ' The default Option Compare Binary makes this comparison case-sensitive, and one
                ' matching reply is enough to pass.
                If KeyResponse = ResultStr Then
                    QueryKey = True
                    Exit Function
                End If
            End If
        Next

        ' Reached only when none of the three attempts produced a matching reply.
        QueryKey = False

    End Function

    ''' <summary>
    ''' Rechecks the key using the mode value read from cell 8: with manualSwitch False the value
    ''' must be 0, and with manualSwitch True it must be 1. Any other pairing closes frmMain; a
    ''' matching mode then still has to pass QueryKey.
    ''' </summary>
    Public Sub Detect()

        Dim i As Integer

        ' The read result lands in i, and i = 0 means non-manual; for example, manualSwitch False
        ' with i = 1 takes the first branch and exits.
        SuperProHelper.RNBOsproRead(SuperProHelper.ApiPack, 8, i)
        ' Added 3/05/01

        If (Not manualSwitch And (i <> 0)) Then

            MsgBox("Manual Mode Security Key. Show Director exiting...", MsgBoxStyle.Critical, "Security Error")
            frmMain.Close()

        ElseIf ((manualSwitch) And (i <> 1)) Then

            ' Reached when manualSwitch is True but cell 8 does not hold 1.
            MsgBox("Requires Manual Mode Security Key. Show Director exiting...", MsgBoxStyle.Critical, "Security Error")
            frmMain.Close()

        Else

            If Not QueryKey() Then
                MsgBox("Active security key required. Show Director exiting...", MsgBoxStyle.Critical, "Security Violation")
                frmMain.Close()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Walks the string two characters at a time (k = 1, 3, 5, 7 for 8 characters) and writes each
    ''' pair's byte into Datain at index i - 1. An odd final character is ignored, and a non-hex
    ''' character gives a digit of -1, so CByte receives a negative value and throws an
    ''' OverflowException.
    ''' </summary>
    Private Function StringToQuery(ByVal QueryStr As String, ByVal Query As Byte()) As Boolean
        Dim i, j, k As Integer
        i = 0
        For k = 1 To Len(QueryStr) - 1 Step 2
            i = i + 1
            j = InStr(ValidStr, Mid(QueryStr, k, 1)) - 1
            Dim l As Integer
            l = InStr(ValidStr, Mid(QueryStr, k + 1, 1)) - 1
            Mid(QueryStr, i, 1) = Chr(j * 16 + l)
            Datain(i - 1) = CByte(j * 16 + l)
        Next k
    End Function

    ''' <summary>
    ''' Writes bytes 0 to 3 as two uppercase hex digits each, padding single digits with a leading
    ''' zero, and appends the result to QueryStr; for example, bytes 255, 0, 16, 1 append
    ''' "FF001001".
    ''' </summary>
    Private Function QueryToString(ByVal Query As Byte(), ByRef QueryStr As String) As Integer
        'Appends the first 4 bytes as an 8 character hex string
        Dim HexStr As String
        Dim TempStr As String
        Dim i As Integer
        Dim J As Integer
        For i = 0 To 3
            TempStr = Hex(Query(i))
            ' Hex drops leading zeros, so byte 10 comes back as "A" and is padded to "0A" to keep
            ' every byte two characters wide.
            If Len(TempStr) = 1 Then
                TempStr = "0" & TempStr
            End If
            QueryStr = QueryStr & TempStr
        Next
    End Function

    'Added 3/5/99
    'Added 4/16/99
    Public Sub InitQueryTable40()

        ' Fills slots 1 to 25 with the pairs for layout "40", which uses cells 11 and 12; calling
        ' it again rewrites the same values.
        Me.QueryTable40(1).Query = "3613110A"
        Me.QueryTable40(1).response = "F6839B1C"
        Me.QueryTable40(2).Query = "369C2021"
        Me.QueryTable40(2).response = "37380AFC"
        Me.QueryTable40(3).Query = "65F1B3F1"
        Me.QueryTable40(3).response = "939356F8"
        Me.QueryTable40(4).Query = "99A6DECE"
        Me.QueryTable40(4).response = "0FA7B04C"
        Me.QueryTable40(5).Query = "27CC406B"
        Me.QueryTable40(5).response = "0F621F2F"
        Me.QueryTable40(6).Query = "48C3884A"
        Me.QueryTable40(6).response = "627E0AEC"
        Me.QueryTable40(7).Query = "C2503877"
        Me.QueryTable40(7).response = "F696C714"
        Me.QueryTable40(8).Query = "C4EFA976"
        Me.QueryTable40(8).response = "3F581EEC"
        Me.QueryTable40(9).Query = "116B4F7A"
        Me.QueryTable40(9).response = "F73A9E64"
        Me.QueryTable40(10).Query = "60AB3FD8"
        Me.QueryTable40(10).response = "A2B60479"
        Me.QueryTable40(11).Query = "03CFEEBA"
        Me.QueryTable40(11).response = "373A407C"
        Me.QueryTable40(12).Query = "C87C3C18"
        Me.QueryTable40(12).response = "57360A69"
        Me.QueryTable40(13).Query = "1D73B1E4"
        Me.QueryTable40(13).response = "BDB6421E"
        Me.QueryTable40(14).Query = "77690685"
        Me.QueryTable40(14).response = "77852A6D"
        Me.QueryTable40(15).Query = "F413E787"
        Me.QueryTable40(15).response = "FEE91A59"
        Me.QueryTable40(16).Query = "3F80F791"
        Me.QueryTable40(16).response = "7FE8A91E"
        Me.QueryTable40(17).Query = "B4AB1597"
        Me.QueryTable40(17).response = "BC53E87A"
        Me.QueryTable40(18).Query = "C451DE50"
        Me.QueryTable40(18).response = "4ABB0A5A"
        Me.QueryTable40(19).Query = "9B72EB01"
        Me.QueryTable40(19).response = "1EF81A94"
        Me.QueryTable40(20).Query = "717BFE7E"
        Me.QueryTable40(20).response = "7D3C18DC"
        Me.QueryTable40(21).Query = "176CBFC2"
        Me.QueryTable40(21).response = "63191103"
        Me.QueryTable40(22).Query = "F8077643"
        Me.QueryTable40(22).response = "BF260438"
        Me.QueryTable40(23).Query = "BC223228"
        Me.QueryTable40(23).response = "3928DF3E"
        Me.QueryTable40(24).Query = "03AABB66"
        Me.QueryTable40(24).response = "8F244098"
        Me.QueryTable40(25).Query = "FCE8C929"
        Me.QueryTable40(25).response = "AE8ECD31"

    End Sub

    'Added 2/1/99
    Public Sub InitQueryTable50()

        ' Fills slots 1 to 25 with the pairs for layout "50", which uses cells 19 and 20.
        Me.QueryTable50(1).Query = "7014DC9B"
        Me.QueryTable50(1).response = "37058E2D"
        Me.QueryTable50(2).Query = "8CDB7D18"
        Me.QueryTable50(2).response = "DB0943D7"
        Me.QueryTable50(3).Query = "33D4065C"
        Me.QueryTable50(3).response = "93281F5E"
        Me.QueryTable50(4).Query = "08A7D45F"
        Me.QueryTable50(4).response = "9F933059"
        Me.QueryTable50(5).Query = "FE0C0EB7"
        Me.QueryTable50(5).response = "BA0B0257"
        Me.QueryTable50(6).Query = "1C808BF6"
        Me.QueryTable50(6).response = "2A4048D0"
        Me.QueryTable50(7).Query = "7E3CF039"
        Me.QueryTable50(7).response = "CCCB1213"
        Me.QueryTable50(8).Query = "9D6719FE"
        Me.QueryTable50(8).response = "338768C7"
        Me.QueryTable50(9).Query = "D08BBB36"
        Me.QueryTable50(9).response = "B629191D"
        Me.QueryTable50(10).Query = "1246479C"
        Me.QueryTable50(10).response = "8803819D"
        Me.QueryTable50(11).Query = "05421144"
        Me.QueryTable50(11).response = "DF0A6281"
        Me.QueryTable50(12).Query = "3766B177"
        Me.QueryTable50(12).response = "03A048DB"
        Me.QueryTable50(13).Query = "A44EA9BE"
        Me.QueryTable50(13).response = "27806405"
        Me.QueryTable50(14).Query = "7DF9493D"
        Me.QueryTable50(14).response = "75168A9D"
        Me.QueryTable50(15).Query = "28C2D042"
        Me.QueryTable50(15).response = "71DFF62C"
        Me.QueryTable50(16).Query = "8892D41E"
        Me.QueryTable50(16).response = "2B03008B"
        Me.QueryTable50(17).Query = "7E53E434"
        Me.QueryTable50(17).response = "342DAB55"
        Me.QueryTable50(18).Query = "B0A86B4F"
        Me.QueryTable50(18).response = "9806C747"
        Me.QueryTable50(19).Query = "89DBD739"
        Me.QueryTable50(19).response = "B10C62CE"
        Me.QueryTable50(20).Query = "8117FB89"
        Me.QueryTable50(20).response = "27120CB9"
        Me.QueryTable50(21).Query = "9ED7B2BC"
        Me.QueryTable50(21).response = "B3B02249"
        Me.QueryTable50(22).Query = "3A9EC687"
        Me.QueryTable50(22).response = "9754115D"
        Me.QueryTable50(23).Query = "08E9106C"
        Me.QueryTable50(23).response = "33B75990"
        Me.QueryTable50(24).Query = "5261E08C"
        Me.QueryTable50(24).response = "57689953"
        Me.QueryTable50(25).Query = "84569FBC"
        Me.QueryTable50(25).response = "742CA55D"

    End Sub

    'Added 9/18/99
    Public Sub InitQueryTable51()
        ' Fills slots 1 to 25 with the pairs for layout "51", which uses cells 27 and 28;
        ' checkKeyVersion uses it as the fallback layout.
        Me.QueryTable51(1).Query = "4016E43A"
        Me.QueryTable51(1).response = "D75FB13E"
        Me.QueryTable51(2).Query = "E9F6ED5E"
        Me.QueryTable51(2).response = "866F201F"
        Me.QueryTable51(3).Query = "F893FBCB"
        Me.QueryTable51(3).response = "832AC593"
        Me.QueryTable51(4).Query = "30B28B98"
        Me.QueryTable51(4).response = "6EED010E"
        Me.QueryTable51(5).Query = "994A898E"
        Me.QueryTable51(5).response = "C11CA031"
        Me.QueryTable51(6).Query = "269515DF"
        Me.QueryTable51(6).response = "83FC72BA"
        Me.QueryTable51(7).Query = "94678614"
        Me.QueryTable51(7).response = "73864082"
        Me.QueryTable51(8).Query = "95BFAF48"
        Me.QueryTable51(8).response = "C5FE6EB0"
        Me.QueryTable51(9).Query = "2E9B6294"
        Me.QueryTable51(9).response = "048BA3C1"
        Me.QueryTable51(10).Query = "5E1133CA"
        Me.QueryTable51(10).response = "D69B301F"
        Me.QueryTable51(11).Query = "9C7E66F2"
        Me.QueryTable51(11).response = "469D7329"
        Me.QueryTable51(12).Query = "B4ACC177"
        Me.QueryTable51(12).response = "C0FFCD32"
        Me.QueryTable51(13).Query = "A1B188DA"
        Me.QueryTable51(13).response = "4018F41D"
        Me.QueryTable51(14).Query = "90D96D55"
        Me.QueryTable51(14).response = "813845B1"
        Me.QueryTable51(15).Query = "E7C51C30"
        Me.QueryTable51(15).response = "A2B91937"
        Me.QueryTable51(16).Query = "D6B0712D"
        Me.QueryTable51(16).response = "E3CEC512"
        Me.QueryTable51(17).Query = "2EF8E824"
        Me.QueryTable51(17).response = "0748095B"
        Me.QueryTable51(18).Query = "77D955EB"
        Me.QueryTable51(18).response = "8650392A"
        Me.QueryTable51(19).Query = "3D7BD578"
        Me.QueryTable51(19).response = "85B9A710"
        Me.QueryTable51(20).Query = "AA2F044A"
        Me.QueryTable51(20).response = "8EB95812"
        Me.QueryTable51(21).Query = "5AF57005"
        Me.QueryTable51(21).response = "C0A5F355"
        Me.QueryTable51(22).Query = "6A434E5C"
        Me.QueryTable51(22).response = "42F4118F"
        Me.QueryTable51(23).Query = "D2016C33"
        Me.QueryTable51(23).response = "6EB4953B"
        Me.QueryTable51(24).Query = "F5D86705"
        Me.QueryTable51(24).response = "3197B05D"
        Me.QueryTable51(25).Query = "77AC1E84"
        Me.QueryTable51(25).response = "C614590D"
    End Sub
    'Added 4/01/03

    Public Sub InitQueryTable52()
        ' Fills slots 1 to 25 with the pairs for layout "52", which uses cells 35 and 36;
        ' checkKeyVersion tries this layout first.
        Me.QueryTable52(1).Query = "3B011905"
        Me.QueryTable52(1).response = "FDF11CE9"
        Me.QueryTable52(2).Query = "580D18E6"
        Me.QueryTable52(2).response = "CC506C07"
        Me.QueryTable52(3).Query = "595A7E0B"
        Me.QueryTable52(3).response = "7FC8BE0B"
        Me.QueryTable52(4).Query = "26858791"
        Me.QueryTable52(4).response = "F48EE83B"
        Me.QueryTable52(5).Query = "F3402E56"
        Me.QueryTable52(5).response = "DB5CD00F"
        Me.QueryTable52(6).Query = "B8F542BB"
        Me.QueryTable52(6).response = "4834E66A"
        Me.QueryTable52(7).Query = "E1ADBCA8"
        Me.QueryTable52(7).response = "ED3CA386"
        Me.QueryTable52(8).Query = "473150D1"
        Me.QueryTable52(8).response = "6A7CB45D"
        Me.QueryTable52(9).Query = "606E4238"
        Me.QueryTable52(9).response = "F3DA2ED5"
        Me.QueryTable52(10).Query = "B21E7BF3"
        Me.QueryTable52(10).response = "179B6B8C"
        Me.QueryTable52(11).Query = "8EA5DC30"
        Me.QueryTable52(11).response = "F75860C9"
        Me.QueryTable52(12).Query = "FA39D276"
        Me.QueryTable52(12).response = "78E0E4E0"
        Me.QueryTable52(13).Query = "EF462B2E"
        Me.QueryTable52(13).response = "90D6C60D"
        Me.QueryTable52(14).Query = "C5112861"
        Me.QueryTable52(14).response = "6A5D451E"
        Me.QueryTable52(15).Query = "EB9BD3C3"
        Me.QueryTable52(15).response = "AA902A0D"
        Me.QueryTable52(16).Query = "DBC892F1"
        Me.QueryTable52(16).response = "F828D00E"
        Me.QueryTable52(17).Query = "4DC0FDF7"
        Me.QueryTable52(17).response = "E6123CCC"
        Me.QueryTable52(18).Query = "AB96ED15"
        Me.QueryTable52(18).response = "38AA65AF"
        Me.QueryTable52(19).Query = "C628D5C3"
        Me.QueryTable52(19).response = "768FD80D"
        Me.QueryTable52(20).Query = "C74656F2"
        Me.QueryTable52(20).response = "7719BCA9"
        Me.QueryTable52(21).Query = "68160D95"
        Me.QueryTable52(21).response = "FABE9ACE"
        Me.QueryTable52(22).Query = "64B6B060"
        Me.QueryTable52(22).response = "6C1490C8"
        Me.QueryTable52(23).Query = "2B2459CF"
        Me.QueryTable52(23).response = "D71CDFE1"
        Me.QueryTable52(24).Query = "DB5B216B"
        Me.QueryTable52(24).response = "41826DC4"
        Me.QueryTable52(25).Query = "6CBFF149"
        Me.QueryTable52(25).response = "F3D9B2A0"
    End Sub
    'Added 5/05/04

    Public Sub InitQueryTable60()

        ' Fills slots 1 to 25 with the pairs for layout "60", which uses cells 43 and 44.
        Me.QueryTable60(1).Query = "D855A1E4"
        Me.QueryTable60(1).response = "54AF47AD"
        Me.QueryTable60(2).Query = "5350AE45"
        Me.QueryTable60(2).response = "B02F590B"
        Me.QueryTable60(3).Query = "96C34D30"
        Me.QueryTable60(3).response = "74EB2277"
        Me.QueryTable60(4).Query = "F58F7553"
        Me.QueryTable60(4).response = "710AF671"
        Me.QueryTable60(5).Query = "FB703620"
        Me.QueryTable60(5).response = "7E1EF851"
        Me.QueryTable60(6).Query = "A28AF8F0"
        Me.QueryTable60(6).response = "F6A52F6B"
        Me.QueryTable60(7).Query = "3317D9F6"
        Me.QueryTable60(7).response = "FEC91CA2"
        Me.QueryTable60(8).Query = "64FDF571"
        Me.QueryTable60(8).response = "7C2FE6A5"
        Me.QueryTable60(9).Query = "C3A6E526"
        Me.QueryTable60(9).response = "6F71B464"
        Me.QueryTable60(10).Query = "580C850E"
        Me.QueryTable60(10).response = "DA2B6243"
        Me.QueryTable60(11).Query = "8613FA4C"
        Me.QueryTable60(11).response = "2A92E060"
        Me.QueryTable60(12).Query = "331CF461"
        Me.QueryTable60(12).response = "606BA063"
        Me.QueryTable60(13).Query = "29D731A3"
        Me.QueryTable60(13).response = "FD0AD435"
        Me.QueryTable60(14).Query = "BB5843EC"
        Me.QueryTable60(14).response = "F11F0C70"
        Me.QueryTable60(15).Query = "AB6E928F"
        Me.QueryTable60(15).response = "42088E40"
        Me.QueryTable60(16).Query = "4B30A490"
        Me.QueryTable60(16).response = "D008C26B"
        Me.QueryTable60(17).Query = "E3D89C14"
        Me.QueryTable60(17).response = "3E2810E1"
        Me.QueryTable60(18).Query = "53D50116"
        Me.QueryTable60(18).response = "D62145B7"
        Me.QueryTable60(19).Query = "F91BC15C"
        Me.QueryTable60(19).response = "35517AE8"
        Me.QueryTable60(20).Query = "D5BE76A9"
        Me.QueryTable60(20).response = "A177A6A7"
        Me.QueryTable60(21).Query = "EBBFE735"
        Me.QueryTable60(21).response = "30A054F5"
        Me.QueryTable60(22).Query = "E926D25A"
        Me.QueryTable60(22).response = "7C05EFE5"
        Me.QueryTable60(23).Query = "0A50E990"
        Me.QueryTable60(23).response = "760AC8C5"
        Me.QueryTable60(24).Query = "3A8B1A9B"
        Me.QueryTable60(24).response = "3C3CBEFD"
        Me.QueryTable60(25).Query = "7BE01303"
        Me.QueryTable60(25).response = "C2101475"

    End Sub

    ''' <summary>
    ''' Fills slots 1 to 25 of QueryTable61 with the pairs for layout "61", which uses cells 51 and
    ''' 52; EraseAllDemoCntr also calls it.
    ''' </summary>
    Public Sub InitQueryTable61()

        Me.QueryTable61(1).Query = "8893DBBF"
        Me.QueryTable61(1).response = "53F74B09"
        Me.QueryTable61(2).Query = "0E9B3690"
        Me.QueryTable61(2).response = "2DDECEBB"
        Me.QueryTable61(3).Query = "2FBB9097"
        Me.QueryTable61(3).response = "37471BC7"
        Me.QueryTable61(4).Query = "1B32B8B6"
        Me.QueryTable61(4).response = "B7E024EE"
        Me.QueryTable61(5).Query = "3E8D9B72"
        Me.QueryTable61(5).response = "D521BD91"
        Me.QueryTable61(6).Query = "1525BB9C"
        Me.QueryTable61(6).response = "CD043E16"
        Me.QueryTable61(7).Query = "41E9DC30"
        Me.QueryTable61(7).response = "06B084E5"
        Me.QueryTable61(8).Query = "DA5D7D05"
        Me.QueryTable61(8).response = "7FE7CB7F"
        Me.QueryTable61(9).Query = "E39686C9"
        Me.QueryTable61(9).response = "1F899BAA"
        Me.QueryTable61(10).Query = "3AEFA91E"
        Me.QueryTable61(10).response = "5C652022"
        Me.QueryTable61(11).Query = "44F17E47"
        Me.QueryTable61(11).response = "E226DEB5"
        Me.QueryTable61(12).Query = "0C0F0262"
        Me.QueryTable61(12).response = "846117E0"
        Me.QueryTable61(13).Query = "0779F53E"
        Me.QueryTable61(13).response = "347B5619"
        Me.QueryTable61(14).Query = "9A8F806C"
        Me.QueryTable61(14).response = "94C20A48"
        Me.QueryTable61(15).Query = "DD9C1B99"
        Me.QueryTable61(15).response = "9B673557"
        Me.QueryTable61(16).Query = "9FC1AE1B"
        Me.QueryTable61(16).response = "2F086DC1"
        Me.QueryTable61(17).Query = "AA2FF6C9"
        Me.QueryTable61(17).response = "88C5DA4D"
        Me.QueryTable61(18).Query = "47992B10"
        Me.QueryTable61(18).response = "62D08FD7"
        Me.QueryTable61(19).Query = "05EAE043"
        Me.QueryTable61(19).response = "DBD949DF"
        Me.QueryTable61(20).Query = "B7332A33"
        Me.QueryTable61(20).response = "795D1B18"
        Me.QueryTable61(21).Query = "BCE70483"
        Me.QueryTable61(21).response = "8B62A9D2"
        Me.QueryTable61(22).Query = "4AF22E4D"
        Me.QueryTable61(22).response = "72AD0BB9"
        Me.QueryTable61(23).Query = "27E5FB35"
        Me.QueryTable61(23).response = "BD5230AC"
        Me.QueryTable61(24).Query = "C15FF06E"
        Me.QueryTable61(24).response = "CEA0AA94"
        Me.QueryTable61(25).Query = "0DD7B7CD"
        Me.QueryTable61(25).response = "4DDC3A1D"

    End Sub

    ''' <summary>
    ''' Fills slots 1 to 25 of QueryTable62 with the pairs for layout "62", which uses cells 59 and
    ''' 60; these are also the cells EraseAllDemoCntr leaves set when it finishes.
    ''' </summary>
    Public Sub InitQueryTable62()

        Me.QueryTable62(1).Query = "50B88D95"
        Me.QueryTable62(1).response = "0ED06ED9"
        Me.QueryTable62(2).Query = "D345DA0D"
        Me.QueryTable62(2).response = "74E07B83"
        Me.QueryTable62(3).Query = "96C35216"
        Me.QueryTable62(3).response = "7C000FF8"
        Me.QueryTable62(4).Query = "62E0B20D"
        Me.QueryTable62(4).response = "E6B0D426"
        Me.QueryTable62(5).Query = "78EFD5EF"
        Me.QueryTable62(5).response = "348FFBE0"
        Me.QueryTable62(6).Query = "2FF67B0E"
        Me.QueryTable62(6).response = "7CF10637"
        Me.QueryTable62(7).Query = "DE024AFC"
        Me.QueryTable62(7).response = "2A9EFA2D"
        Me.QueryTable62(8).Query = "BE12FA86"
        Me.QueryTable62(8).response = "4D9E6769"
        Me.QueryTable62(9).Query = "4455F1A1"
        Me.QueryTable62(9).response = "3CB0E87B"
        Me.QueryTable62(10).Query = "3307A281"
        Me.QueryTable62(10).response = "9FF8572A"
        Me.QueryTable62(11).Query = "02925A89"
        Me.QueryTable62(11).response = "6DAEB8D8"
        Me.QueryTable62(12).Query = "941D38B4"
        Me.QueryTable62(12).response = "C468179F"
        Me.QueryTable62(13).Query = "0C0E9933"
        Me.QueryTable62(13).response = "64E67EE9"
        Me.QueryTable62(14).Query = "E2CDD458"
        Me.QueryTable62(14).response = "7FE46F15"
        Me.QueryTable62(15).Query = "37CB28B2"
        Me.QueryTable62(15).response = "7CF6608F"
        Me.QueryTable62(16).Query = "65C4F27A"
        Me.QueryTable62(16).response = "76B828F9"
        Me.QueryTable62(17).Query = "DB41232D"
        Me.QueryTable62(17).response = "1FD5CF06"
        Me.QueryTable62(18).Query = "2860F27B"
        Me.QueryTable62(18).response = "1E0E354B"
        Me.QueryTable62(19).Query = "55D7CE60"
        Me.QueryTable62(19).response = "AE52B325"
        Me.QueryTable62(20).Query = "78379791"
        Me.QueryTable62(20).response = "E8E43A93"
        Me.QueryTable62(21).Query = "866E0D19"
        Me.QueryTable62(21).response = "6AACDEF6"
        Me.QueryTable62(22).Query = "69908944"
        Me.QueryTable62(22).response = "69459CBF"
        Me.QueryTable62(23).Query = "52D7EBBC"
        Me.QueryTable62(23).response = "78F07FAA"
        Me.QueryTable62(24).Query = "51E8D3F2"
        Me.QueryTable62(24).response = "09A47FF0"
        Me.QueryTable62(25).Query = "235714BF"
        Me.QueryTable62(25).response = "A978A4FC"

    End Sub

End Class

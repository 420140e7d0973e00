' Checks shared helpers directly, without the main window: saving and loading the recent-files
' list, splitting milliseconds into time fields, swapping colour bytes, and checking and cleaning
' file names.
Imports System.IO
Imports FXGEN

Public Class UtilityTests

    <Fact>
    Public Sub RecentFilesSaveThenLoadKeepsExistingFilesOnly()
        ' Each run gets its own folder under the temp path, named by a new GUID.
        Dim dir = Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName
        Dim kept = IO.Path.Combine(dir, "a.lib")
        ' Only this path exists on disk; gone.lib is never created.
        File.WriteAllText(kept, "")
        Dim list As New MRU
        list.addItem(kept)
        list.addItem(IO.Path.Combine(dir, "gone.lib"))
        list.addItem(kept)
        Dim cfg = IO.Path.Combine(dir, "fxgen_recentfiles.cfg")
        list.save(cfg)

        Dim again As New MRU
        Assert.True(again.load(cfg))
        ' Both the missing file and the repeated add are gone after the load, leaving one entry.
        Assert.Equal(New Object() {kept}, again.items.ToArray())
        ' A config file that does not exist makes load return False.
        Assert.False(again.load(IO.Path.Combine(dir, "none.cfg")))
    End Sub

    <Fact>
    Public Sub RecentFilesKeepAtMostEightDroppingTheOldest()
        Dim list As New MRU
        ' Nine adds, f0 to f8, for a list that holds eight.
        For i = 0 To 8
            list.addItem("f" & i)
        Next
        Assert.Equal(8, list.items.Count)
        ' f0 was dropped, so index 0 holds the oldest entry still kept.
        Assert.Equal("f1", list.items(0))
    End Sub

    <Fact>
    Public Sub TimeOpSplitsMillisecondsIntoFrames()
        ' 3723550 ms is 1 h, 2 min, 3 s and 550 ms, and the 550 ms become frame 16.
        Dim t = New TimeOp().toTime(3723550)
        Assert.Equal(New Byte() {1, 2, 3, 16}, New Byte() {t.hh, t.mm, t.ss, t.ff})
    End Sub

    <Fact>
    Public Sub ColoursSwapTheirOuterBytes()
        ' 12 34 56 comes back as 56 34 12: the first and last bytes swap and the middle one stays.
        Assert.Equal("563412", intToHex(&H123456))
        Assert.Equal(&H563412, CInt(reverseColor(&H123456)))
    End Sub

    <Fact>
    Public Sub FileNamesAreCheckedAndCleaned()
        Assert.False(IsFilenameValid("a:b"))
        Assert.True(IsFilenameValid("shell 1"))
        ' The slash and both brackets each become an underscore.
        Assert.Equal("a_b_c_", cleanName("a/b[c]"))
    End Sub

End Class

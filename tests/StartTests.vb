''' <summary>
''' Calls Program.Start with no security key attached, checks that both security messages were
''' reported, then inside Run checks that the main form is hidden but that its load still built the
''' toolbar tools, the component tree's nodes and the Library and Test Viewer dock panes.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub WithoutTheKeyTheProgramSaysSoAndClosesAfterLoadBuiltTheWindow()
        Program.Start()
        Assert.Contains(StartMessages, Function(m) m = "Security Error: Please attach security key to parallel port.")
        Assert.Contains(StartMessages, Function(m) m = "Security Violation: Security key required. Show Director exiting...")
        Run(Sub()
                Assert.False(Main.Visible)
                Assert.Equal("MnuFXGNewLibrary", Main.UltraToolbarsManager1.Tools("MnuFXGNewLibrary").Key)
                For Each nodeKey In {"STAR", "SHELL", "PATTERN", "DELAY", "REPEAT", "BEHAVIOR", "SOUND"}
                    Assert.NotNull(Main.Components_Tree.GetNodeByKey(nodeKey))
                Next
                Assert.Equal("Library", Main.UltraDockManager1.ControlPanes("LibraryTree").Text)
                Assert.Equal("Test Viewer", Main.UltraDockManager1.ControlPanes("TestViewer").Text)
            End Sub)
    End Sub

End Class

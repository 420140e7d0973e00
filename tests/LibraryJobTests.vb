Public Class LibraryJobTests

    <Fact>
    Public Sub NewLibraryShowsTheUnnamedLibraryAndEnablesItsTools()
        Run(Sub()
                ClickTool("MnuFXGNewLibrary")
                Dim root = Main.Library_tree.GetNodeByKey("ROOT")
                Assert.Equal("Unnamed Library", root.Text)
                Assert.NotNull(Main.Library_tree.GetNodeByKey("EFFECTS"))
                Assert.NotNull(Main.Library_tree.GetNodeByKey("PATTERNS"))
                Assert.True(Main.UltraToolbarsManager1.Tools("MnuFXGSaveLibrary").SharedProps.Enabled)
                Assert.True(Main.UltraToolbarsManager1.Tools("MnuCTFXGNewEffect").SharedProps.Enabled)
            End Sub)
    End Sub

End Class

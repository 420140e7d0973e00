' Loads, imports and displays effect libraries held in the shared currentLibrary. loadLibrary
' reads a file and asks for its password when one is set. On success it replaces currentLibrary
' and rebuilds the tree and property grid. ListLibrary rebuilds the same views from whatever
' currentLibrary holds at the time. import_Library reads a second file under the same password
' check and appends its shells and patterns into currentLibrary, using nameExists to give each
' clashing name a numeric suffix. Import changes only the data, so the tree and grid keep showing
' the previous contents until they are rebuilt.
Imports VSDSupport
Imports PureComponents.TreeView

Module LibraryManagement



    ''' <summary>
    ''' Carga la libreria en la estructura del programa
    ''' </summary>
    ''' <param name="path">Dirección a cargar</param>
    ''' <returns>True si todo fue bien</returns>
    Function loadLibrary(ByVal path As String) As Boolean
        Dim isOpen As Boolean = True
        Dim cLibrary As New EffectLibrary
        ' The file is read first so its Password is known; currentLibrary stays untouched until
        ' the checks below pass.
        cLibrary.Load(path)

        ' An empty Password means the library is unlocked and opens without a prompt.
        If cLibrary.Password.Length > 0 Then
            'Le preguntamos la password
            Dim pw As String
            pw = InputBox(messages.getMessage("FXGMSG_LibraryLocked"), messages.getMessage("TitlesLibraryLocked"))
            ' A blank answer, which InputBox also gives when the dialog is cancelled, returns
            ' False and leaves currentLibrary and the views as they were.
            If pw.Length = 0 Then Return False
            'Validacion del password
            If pw = cLibrary.Password Then
                isOpen = True
            Else
                ' A mismatch shows an error and falls through to return False, so nothing
                ' displayed changes.
                MsgBox(messages.getMessage("FXGMSG_WrongPassword"), MsgBoxStyle.Critical, messages.getMessage("TitlesError"))
                isOpen = False
                cLibrary = Nothing
            End If
        End If

        If isOpen Then

            ' From here on every view reads from currentLibrary, so it must be set before the tree
            ' and grid are rebuilt.
            currentLibrary = cLibrary
            ' Keys are cleared along with nodes so that the fixed keys ROOT, EFFECTS and PATTERNS,
            ' and each item name, can be registered again on reload.
            frmMain.Library_tree.ClearNodeKeys()
            frmMain.Library_tree.Nodes.Clear()
            ' In these Add calls the first argument is the shown text and the second is the key
            ' later passed to GetNodeByKey; the root shows the library name.
            frmMain.Library_tree.Nodes.Add(currentLibrary.Name, "ROOT")
            frmMain.Library_tree.GetNodeByKey("ROOT").Nodes.Add("EFFECTS", "EFFECTS")
            frmMain.Library_tree.GetNodeByKey("ROOT").Nodes.Add("PATTERNS", "PATTERNS")

            '' Efectos
            For n As Integer = 0 To currentLibrary.ShellLibrary.GetShellCount - 1
                ' Each shell node uses its name as both text and key, which is how the next line
                ' finds it again to set its icon.
                frmMain.Library_tree.GetNodeByKey("EFFECTS").Nodes.Add(currentLibrary.ShellLibrary.GetShell(n).Name, currentLibrary.ShellLibrary.GetShell(n).Name)
                frmMain.Library_tree.GetNodeByKey(currentLibrary.ShellLibrary.GetShell(n).Name).Image = Icons.getBitmap("ICO_SHELL")
            Next

            '' Damos de alta los patterns
            For n As Integer = 0 To currentLibrary.PatternLibrary.GetPatternCount - 1
                ' Patterns follow the same name-as-key scheme as shells, under the PATTERNS node.
                frmMain.Library_tree.GetNodeByKey("PATTERNS").Nodes.Add(currentLibrary.PatternLibrary.GetPattern(n).Name, currentLibrary.PatternLibrary.GetPattern(n).Name)
                frmMain.Library_tree.GetNodeByKey(currentLibrary.PatternLibrary.GetPattern(n).Name).Image = Icons.getBitmap("ICO_PATTERN")
            Next


            '  Expandimos el tree
            frmMain.Library_tree.ExpandAll()

            ' Datos de la librería
            Dim category_1 As XtremePropertyGrid.PropertyGridItem
            Dim item As XtremePropertyGrid.PropertyGridItem

            ' The grid is emptied first so only this library's fields remain: name, path, author,
            ' description and password.
            frmMain.PropertyGrid.propertyGrid.Categories.Clear()
            category_1 = frmMain.PropertyGrid.propertyGrid.AddCategory(messages.getMessage("PILibraryInformation"))
            item = category_1.AddChildItem(XtremePropertyGrid.PropertyItemType.PropertyItemString, messages.getMessage("PILibraryName"), currentLibrary.Name)
            item.Description = messages.getMessage("PIHLibraryName")
            ' The path item is read-only, unlike the other four.
            item = category_1.AddChildItem(XtremePropertyGrid.PropertyItemType.PropertyItemString, messages.getMessage("PILibraryFileName"), currentLibrary.Path)
            item.Description = ""
            item.ReadOnly = True
            item = category_1.AddChildItem(XtremePropertyGrid.PropertyItemType.PropertyItemString, messages.getMessage("PILibraryAuthor"), currentLibrary.Author)
            item.Description = messages.getMessage("PIHLibraryAuthor")
            item = category_1.AddChildItem(XtremePropertyGrid.PropertyItemType.PropertyItemString, messages.getMessage("PILibraryDescription"), currentLibrary.Description)
            item.Description = messages.getMessage("PIHLibraryDescription")
            ' The password value is shown behind a mask rather than as plain text.
            item = category_1.AddChildItem(XtremePropertyGrid.PropertyItemType.PropertyItemString, messages.getMessage("PILibraryPassword"), currentLibrary.Password)
            item.Description = messages.getMessage("PIHLibraryPassword")
            item.PasswordMask = True
            category_1.Expanded = True

            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Merges another library file into currentLibrary, which must already be set because it is
    ''' read and extended here; the password check behaves as in loadLibrary.
    ''' </summary>
    Function import_Library(ByVal path As String) As Boolean
        Dim isOpen As Boolean = True
        Dim loadedLibrary As EffectLibrary
        Dim cLibrary As New EffectLibrary
        loadedLibrary = New EffectLibrary
        cLibrary.Load(path)

        If cLibrary.Password.Length > 0 Then
            'Le preguntamos la password
            Dim pw As String
            pw = InputBox(messages.getMessage("FXGMSG_LibraryLocked"), messages.getMessage("TitlesLibraryLocked"))
            If pw.Length = 0 Then Return False
            'Validacion del password
            If pw = cLibrary.Password Then
                isOpen = True
            Else
                MsgBox(messages.getMessage("FXGMSG_WrongPassword"), MsgBoxStyle.Critical, messages.getMessage("TitlesError"))
                isOpen = False
                cLibrary = Nothing
            End If
        End If

        If isOpen Then
            ' loadedLibrary only serves as the source; what gets added below are the results of
            ' CloneShell and ClonePattern, not its own items.
            loadedLibrary = cLibrary

            '' Efectos
            For n As Integer = 0 To loadedLibrary.ShellLibrary.GetShellCount - 1
                Dim count As Integer = 0
                ' When the name is taken, count climbs from 1 until a free suffix appears. With
                ' Fire and Fire(1) already present, the loop stops at 2 and the clone becomes
                ' Fire(2).
                If nameExists(loadedLibrary.ShellLibrary.GetShell(n).Name) Then
                    count = 1
                    While nameExists(loadedLibrary.ShellLibrary.GetShell(n).Name & "(" & count & ")")
                        count = count + 1
                    End While
                End If
                Dim loadedShell As New VSDSupport.Shell
                loadedShell = loadedLibrary.ShellLibrary.GetShell(n).CloneShell
                If count > 0 Then
                    loadedShell.Name = loadedLibrary.ShellLibrary.GetShell(n).Name & "(" & count & ")"

                End If
                ' Each added shell takes part in later nameExists checks, so two same-named items
                ' in the imported file also end up with distinct suffixes.
                currentLibrary.ShellLibrary.AddShell(loadedShell)

            Next

            '' Damos de alta los patterns
            For n As Integer = 0 To loadedLibrary.PatternLibrary.GetPatternCount - 1
                Dim count As Integer = 0
                ' nameExists searches shells as well as patterns, so a pattern named like an
                ' existing shell is renamed too.
                If nameExists(loadedLibrary.PatternLibrary.GetPattern(n).Name) Then
                    count = 1
                    While nameExists(loadedLibrary.PatternLibrary.GetPattern(n).Name & "(" & count & ")")
                        count = count + 1
                    End While
                End If
                Dim loadedPattern As New Pattern
                loadedPattern = loadedLibrary.PatternLibrary.GetPattern(n).ClonePattern
                If count > 0 Then
                    loadedPattern.Name = loadedLibrary.PatternLibrary.GetPattern(n).Name & "(" & count & ")"
                End If
                currentLibrary.PatternLibrary.AddPattern(loadedPattern)

            Next


            Return True
        Else
            Return False
        End If
    End Function


    Function nameExists(ByVal name As String) As Boolean
        ''Verifica si el nombre ya esta en la biblioteca
        Dim result As Boolean = False
        ' The name counts as taken when either the shell lookup or the pattern lookup returns an
        ' object.
        If Not IsNothing(currentLibrary.ShellLibrary.GetShell(name)) Or Not IsNothing(currentLibrary.PatternLibrary.GetPattern(name)) Then result = True


        Return result
    End Function

    ''' <summary>
    ''' Rebuilds the tree and grid from the current state of currentLibrary, without loading
    ''' anything or prompting.
    ''' </summary>
    Sub ListLibrary()

        frmMain.Library_tree.ClearNodeKeys()
        frmMain.Library_tree.Nodes.Clear()
        frmMain.Library_tree.Nodes.Add(currentLibrary.Name, "ROOT")
        ' Unlike loadLibrary, the two branch texts here come from messages, while their keys stay
        ' EFFECTS and PATTERNS so the lookups below still work.
        frmMain.Library_tree.GetNodeByKey("ROOT").Nodes.Add(messages.getMessage("FXGLTEffects"), "EFFECTS")
        frmMain.Library_tree.GetNodeByKey("ROOT").Nodes.Add(messages.getMessage("FXGLTPatterns"), "PATTERNS")

        '' ordenamos las subrutinas
        currentLibrary.ShellLibrary.Sort(False)

        '' Efectos
        For n As Integer = 0 To currentLibrary.ShellLibrary.GetShellCount - 1
            ' Shells were sorted just before this loop, so tree order follows the sorted library;
            ' patterns are listed in stored order.
            Try
                frmMain.Library_tree.GetNodeByKey("EFFECTS").Nodes.Add(currentLibrary.ShellLibrary.GetShell(n).Name, currentLibrary.ShellLibrary.GetShell(n).Name)
                frmMain.Library_tree.GetNodeByKey(currentLibrary.ShellLibrary.GetShell(n).Name).Image = Icons.getBitmap("ICO_SHELL")
            Catch
                ' A failure while adding one shell shows its name with the error text, and the
                ' loop moves on to the next shell.
                MsgBox(currentLibrary.ShellLibrary.GetShell(n).Name & vbCr & Err.Description, MsgBoxStyle.Critical, messages.getMessage("TitlesError"))
            End Try
        Next


        '' Damos de alta los patterns
        For n As Integer = 0 To currentLibrary.PatternLibrary.GetPatternCount - 1
            ' Pattern adds have no such guard, so an error here ends the method before the tree is
            ' expanded and the grid is filled.
            frmMain.Library_tree.GetNodeByKey("PATTERNS").Nodes.Add(currentLibrary.PatternLibrary.GetPattern(n).Name, currentLibrary.PatternLibrary.GetPattern(n).Name)
            frmMain.Library_tree.GetNodeByKey(currentLibrary.PatternLibrary.GetPattern(n).Name).Image = Icons.getBitmap("ICO_PATTERN")
        Next

        '  Expandimos el tree
        frmMain.Library_tree.ExpandAll()


        ' Datos de la librería
        Dim category_1 As XtremePropertyGrid.PropertyGridItem
        Dim item As XtremePropertyGrid.PropertyGridItem

        ' This grid block matches loadLibrary's, so both leave the same five items with the path
        ' read-only and the password masked.
        frmMain.PropertyGrid.propertyGrid.Categories.Clear()
        category_1 = frmMain.PropertyGrid.propertyGrid.AddCategory(messages.getMessage("PILibraryInformation"))
        item = category_1.AddChildItem(XtremePropertyGrid.PropertyItemType.PropertyItemString, messages.getMessage("PILibraryName"), currentLibrary.Name)
        item.Description = messages.getMessage("PIHLibraryName")
        item = category_1.AddChildItem(XtremePropertyGrid.PropertyItemType.PropertyItemString, messages.getMessage("PILibraryFileName"), currentLibrary.Path)
        item.Description = ""
        item.ReadOnly = True
        item = category_1.AddChildItem(XtremePropertyGrid.PropertyItemType.PropertyItemString, messages.getMessage("PILibraryAuthor"), currentLibrary.Author)
        item.Description = messages.getMessage("PIHLibraryAuthor")
        item = category_1.AddChildItem(XtremePropertyGrid.PropertyItemType.PropertyItemString, messages.getMessage("PILibraryDescription"), currentLibrary.Description)
        item.Description = messages.getMessage("PIHLibraryDescription")
        item = category_1.AddChildItem(XtremePropertyGrid.PropertyItemType.PropertyItemString, messages.getMessage("PILibraryPassword"), currentLibrary.Password)
        item.Description = messages.getMessage("PIHLibraryPassword")
        item.PasswordMask = True
        category_1.Expanded = True

    End Sub


End Module

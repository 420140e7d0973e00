' Stand-in for the maker's VSDSupport effect library, which can't be had here: EffectLibrary
' with its ShellLibrary and PatternLibrary, Shell (an effect and its layer tree) and Pattern
' (a set of dots). A library is saved as one XML file (.lib); SaveEffect writes one shell or
' pattern with its type to an .fx file. Getters return the library's own (live) objects.
Imports System.Xml.Linq

Namespace VSDSupport

    Public Class EffectLibrary
        Public Name As String = ""
        Public Path As String = ""
        Public Author As String = ""
        Public Description As String = ""
        Public Password As String = ""
        Public ReadOnly Property ShellLibrary As New ShellLibrary
        Public ReadOnly Property PatternLibrary As New PatternLibrary

        ''' <summary>Replaces everything with the contents of the .lib file and sets Path.</summary>
        Public Sub Load(path As String)
            ModelXml.ReadInto(ModelXml.Load(path), Me)
            Me.Path = path
        End Sub

        Public Function Save(path As String) As Boolean
            Try
                ModelXml.Save(ModelXml.ToXml(Me), path)
                Return True
            Catch
                Return False
            End Try
        End Function

        ''' <summary>Writes the shell (type 1) or pattern (type 2) named ed.name to an .fx file.</summary>
        Public Sub SaveEffect(ed As EffectDescription, filename As String)
            Dim item As Object
            If ed.type = EffectDescription.EFFECT_TYPE.EFFECTTYPE_PATTERN Then
                item = PatternLibrary.GetPattern(ed.name)
            Else
                item = ShellLibrary.GetShell(ed.name)
            End If
            ModelXml.Save(New XElement("Effect", New XAttribute("type", CInt(ed.type)), ModelXml.ToXml(item)), filename)
        End Sub

        ''' <summary>Adds the shell or pattern of an .fx file. Shells and patterns share the library
        ''' tree's keys, so a name already used by either gets a "(n)" suffix, the way
        ''' FXGEN's own library import does; nothing in the library is replaced.</summary>
        Public Sub LoadEffect(filename As String)
            Dim x As XElement = ModelXml.Load(filename)
            If CInt(x.Attribute("type").Value) = EffectDescription.EFFECT_TYPE.EFFECTTYPE_PATTERN Then
                Dim p As Pattern = ModelXml.ReadInto(x.Elements().First(), New Pattern)
                p.Name = FreeName(p.Name)
                PatternLibrary.AddPattern(p)
            Else
                Dim s As Shell = ModelXml.ReadInto(x.Elements().First(), New Shell)
                s.Name = FreeName(s.Name)
                ShellLibrary.AddShell(s)
            End If
        End Sub

        Private Function FreeName(name As String) As String
            Dim result As String = name
            Dim count As Integer = 0
            While ShellLibrary.GetShell(result) IsNot Nothing OrElse PatternLibrary.GetPattern(result) IsNot Nothing
                count += 1
                result = name & "(" & count & ")"
            End While
            Return result
        End Function
    End Class

    Public Class ShellLibrary
        Private shells As New List(Of Shell)

        Public Function GetShellCount() As Integer
            Return shells.Count
        End Function

        Public Function GetShell(index As Integer) As Shell
            Return shells(index)
        End Function

        ''' <summary>The shell with exactly this name, or Nothing.</summary>
        Public Function GetShell(name As String) As Shell
            Return shells.Find(Function(s) s.Name = name)
        End Function

        Public Sub AddShell(s As Shell)
            shells.Add(s)
        End Sub

        Public Sub DeleteShell(name As String)
            shells.Remove(GetShell(name))
        End Sub

        ''' <summary>Orders the shells by name (descending when asked).</summary>
        Public Sub Sort(descending As Boolean)
            shells.Sort(Function(a, b) String.Compare(a.Name, b.Name, StringComparison.CurrentCultureIgnoreCase))
            If descending Then shells.Reverse()
        End Sub
    End Class

    Public Class PatternLibrary
        Private patterns As New List(Of Pattern)

        Public Function GetPatternCount() As Integer
            Return patterns.Count
        End Function

        Public Function GetPattern(index As Integer) As Pattern
            Return patterns(index)
        End Function

        ''' <summary>The pattern with exactly this name, or Nothing.</summary>
        Public Function GetPattern(name As String) As Pattern
            Return patterns.Find(Function(p) p.Name = name)
        End Function

        ''' <summary>Index of the pattern with this name, -1 when absent.</summary>
        Public Function GetPatternIndex(name As String) As Integer
            Return patterns.FindIndex(Function(p) p.Name = name)
        End Function

        Public Sub AddPattern(p As Pattern)
            patterns.Add(p)
        End Sub

        Public Sub DeletePattern(name As String)
            patterns.Remove(GetPattern(name))
        End Sub

        ''' <summary>An independent copy of a pattern, not added to the library.</summary>
        Public Function CopyPattern(index As Integer) As Pattern
            Return patterns(index).ClonePattern()
        End Function
    End Class

    ''' <summary>An effect: its settings, text information values and its layer tree.</summary>
    Public Class Shell
        Public Name As String = ""
        Public Description As String = ""
        Public BaseCaliber As Single
        Public ShellType As SHELL_TYPE = SHELL_TYPE.SHELL_AERIAL
        Private info As New Dictionary(Of String, String)
        Private root As New Layer

        Public Function GetInformationValue(key As String) As String
            Return If(info.ContainsKey(key), info(key), "")
        End Function

        Public Sub SetInformationValue(key As String, value As String)
            info(key) = value
        End Sub

        ''' <summary>The live layer with this ID (0 is the root), or Nothing.</summary>
        Public Function GetLayer(id As Integer) As Layer
            Return Find(root, Function(l) l.ID = id)
        End Function

        ''' <summary>The layer holding layer id among its children; Nothing for the root.</summary>
        Public Function GetFatherLayer(id As Integer) As Layer
            Return Find(root, Function(l) l.childrenList.Exists(Function(c) c.ID = id))
        End Function

        Private Function Find(l As Layer, match As Predicate(Of Layer)) As Layer
            If match(l) Then Return l
            For Each c As Layer In l.childrenList
                Dim r As Layer = Find(c, match)
                If r IsNot Nothing Then Return r
            Next
            Return Nothing
        End Function

        ''' <summary>Appends l itself under the parent and numbers it and its children with fresh IDs.
        ''' Returns l's new ID.</summary>
        Public Function AddLayer(parentId As Integer, l As Layer) As Integer
            Dim nextId As Integer = MaxId(root) + 1
            GetLayer(parentId).childrenList.Add(l)
            Renumber(l, nextId)
            Return l.ID
        End Function

        Private Function MaxId(l As Layer) As Integer
            Dim m As Integer = l.ID
            For Each c As Layer In l.childrenList
                m = Math.Max(m, MaxId(c))
            Next
            Return m
        End Function

        Private Sub Renumber(l As Layer, ByRef nextId As Integer)
            l.ID = nextId
            nextId += 1
            For Each c As Layer In l.childrenList
                Renumber(c, nextId)
            Next
        End Sub

        ''' <summary>Removes the layer and everything under it.</summary>
        Public Sub DeleteLayer(id As Integer)
            GetFatherLayer(id).childrenList.Remove(GetLayer(id))
        End Sub

        ''' <summary>Moves the layer, with its children and ID, to the end of another parent's list.</summary>
        Public Sub MoveLayer(id As Integer, newParentId As Integer)
            Dim l As Layer = GetLayer(id)
            GetFatherLayer(id).childrenList.Remove(l)
            GetLayer(newParentId).childrenList.Add(l)
        End Sub

        Public Function CloneShell() As Shell
            Return ModelXml.Copy(Me)
        End Function
    End Class

    ''' <summary>A pattern: dots placed by the pattern editor, plus text information values.</summary>
    Public Class Pattern
        Public Name As String = ""
        Public BuiltCaliber As Single
        Private info As New Dictionary(Of String, String)
        Public ReadOnly Property Dots As New List(Of PatternDot)

        Public Function GetInformationValue(key As String) As String
            Return If(info.ContainsKey(key), info(key), "")
        End Function

        Public Sub SetInformationValue(key As String, value As String)
            info(key) = value
        End Sub

        Public Function GetDotCount() As Integer
            Return Dots.Count
        End Function

        Public Function ClonePattern() As Pattern
            Return ModelXml.Copy(Me)
        End Function
    End Class

    ''' <summary>One star of a pattern: where it sits and which particle it is.</summary>
    Public Class PatternDot
        Public x As Single
        Public y As Single
        Public particleName As String = ""
    End Class

End Namespace

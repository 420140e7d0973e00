' Stand-in for the maker's VSDSupport particle library reader and visual.cfg reader, which
' can't be had here. Both files are plain text: "key=value" lines, ";" starts a comment.
' particlelibrary.lib has a [Particle] or [Behavior] line before each entry's keys:
' a particle has Name, Colors (how many colours it uses) and CustomData (True when it has
' spray data); a behaviour has Name, ParamCount and Param1..ParamN (parameter captions).

Namespace VSDSupport

    Friend Module KeyValueText
        ''' <summary>Adds "key=value" from line to d; other lines are ignored.</summary>
        Sub AddPair(line As String, d As Dictionary(Of String, String))
            Dim i As Integer = line.IndexOf("="c)
            If i > 0 AndAlso Not line.TrimStart().StartsWith(";") Then d(line.Substring(0, i).Trim()) = line.Substring(i + 1).Trim()
        End Sub

        Function Value(d As Dictionary(Of String, String), key As String) As String
            If d Is Nothing OrElse Not d.ContainsKey(key) Then Return ""
            Return d(key)
        End Function
    End Module

    Public Class ParticleManager
        Private particles As New List(Of Dictionary(Of String, String))
        Private behaviors As New List(Of Dictionary(Of String, String))

        ''' <summary>Reads the particle library; what an earlier Load read is dropped.</summary>
        Public Sub Load(path As String)
            particles.Clear()
            behaviors.Clear()
            Dim entry As Dictionary(Of String, String) = Nothing
            For Each line As String In IO.File.ReadAllLines(path)
                Select Case line.Trim()
                    Case "[Particle]"
                        entry = New Dictionary(Of String, String)
                        particles.Add(entry)
                    Case "[Behavior]"
                        entry = New Dictionary(Of String, String)
                        behaviors.Add(entry)
                    Case Else
                        If entry IsNot Nothing Then AddPair(line, entry)
                End Select
            Next
        End Sub

        Public Function GetParticleCount() As Integer
            Return particles.Count
        End Function

        Public Function GetParticleName(i As Integer) As String
            Return Value(particles(i), "Name")
        End Function

        Public Function GetParticleColorsUsed(i As Integer) As Integer
            Return Val(Value(particles(i), "Colors"))
        End Function

        ''' <summary>False for "" or a name not in the library.</summary>
        Public Function HaveParticleCustomData(name As String) As Boolean
            Return Value(particles.Find(Function(p) Value(p, "Name") = name), "CustomData") = "True"
        End Function

        Public Function GetBehaviorCount() As Integer
            Return behaviors.Count
        End Function

        ''' <summary>"" when there is no such behaviour.</summary>
        Public Function GetBehaviorName(i As Integer) As String
            If i >= behaviors.Count Then Return ""
            Return Value(behaviors(i), "Name")
        End Function

        ''' <summary>A behaviour's key ("ParamCount", "Param1".."ParamN"); "" when missing, but
        ''' "0" for a missing ParamCount, as callers assign it to an Integer.</summary>
        Public Function GetBehaviorInformationValue(name As String, key As String) As String
            Return Info(behaviors.Find(Function(b) Value(b, "Name") = name), key)
        End Function

        Public Function GetBehaviorInformationValue(index As Integer, key As String) As String
            Return Info(If(index < behaviors.Count, behaviors(index), Nothing), key)
        End Function

        Private Function Info(b As Dictionary(Of String, String), key As String) As String
            Dim v As String = Value(b, key)
            If v = "" AndAlso key = "ParamCount" Then Return "0"
            Return v
        End Function
    End Class

    ''' <summary>The program's visual settings file (visual.cfg), key=value lines.</summary>
    Public Class VisualConfigFile
        Private values As New Dictionary(Of String, String)

        ''' <summary>Reads the file if it exists; a missing file leaves no values.</summary>
        Public Sub Load(filename As String)
            values.Clear()
            If Not IO.File.Exists(filename) Then Return
            For Each line As String In IO.File.ReadAllLines(filename)
                AddPair(line, values)
            Next
        End Sub

        ''' <summary>The value of key, "" when missing.</summary>
        Public Function GetValue(key As String) As String
            Return Value(values, key)
        End Function
    End Class

End Namespace

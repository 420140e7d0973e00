' Stand-in for the maker's VSDSupport file format, which can't be had here: the model objects
' are written as plain XML by reflection over their fields, and read back the same way.
' Simple fields become attributes, arrays space-separated attributes, nested objects child
' elements named after the field, lists child elements named after each item's class (so a
' layer comes back as its own subclass), and string dictionaries <item key= value=/> elements.
' Writing then reading also gives the deep copies (CloneShell, ClonePattern, CopyLayer).
Imports System.Globalization
Imports System.Reflection
Imports System.Xml.Linq

Namespace VSDSupport

    Friend Module ModelXml
        Private Const Fields As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic

        ' Backing fields of auto-properties start with "_".
        Private Function XmlName(f As FieldInfo) As String
            Return f.Name.TrimStart("_"c)
        End Function

        Private Function Text(v As Object) As String
            If TypeOf v Is Single OrElse TypeOf v Is Double Then Return DirectCast(v, IFormattable).ToString("R", CultureInfo.InvariantCulture)
            Return Convert.ToString(v, CultureInfo.InvariantCulture)
        End Function

        Private Function Parse(s As String, t As Type) As Object
            If t.IsEnum Then Return [Enum].Parse(t, s)
            Return Convert.ChangeType(s, t, CultureInfo.InvariantCulture)
        End Function

        Function ToXml(o As Object, Optional tag As String = Nothing) As XElement
            Dim e As New XElement(If(tag, o.GetType().Name))
            For Each f As FieldInfo In o.GetType().GetFields(Fields)
                Dim v As Object = f.GetValue(o)
                Dim n As String = XmlName(f)
                If v Is Nothing Then
                ElseIf TypeOf v Is String OrElse v.GetType().IsPrimitive OrElse v.GetType().IsEnum Then
                    e.SetAttributeValue(n, Text(v))
                ElseIf TypeOf v Is Array Then
                    e.SetAttributeValue(n, String.Join(" ", DirectCast(v, Array).Cast(Of Object).Select(AddressOf Text)))
                ElseIf TypeOf v Is IDictionary(Of String, String) Then
                    e.Add(New XElement(n, DirectCast(v, IDictionary(Of String, String)).Select(
                        Function(p) New XElement("item", New XAttribute("key", p.Key), New XAttribute("value", p.Value)))))
                ElseIf TypeOf v Is IList Then
                    e.Add(New XElement(n, DirectCast(v, IList).Cast(Of Object).Select(Function(x) ToXml(x))))
                Else
                    e.Add(ToXml(v, n))
                End If
            Next
            Return e
        End Function

        ''' <summary>Fills o's fields from e; fields e doesn't mention keep their value.</summary>
        Function ReadInto(e As XElement, o As Object) As Object
            For Each f As FieldInfo In o.GetType().GetFields(Fields)
                Dim n As String = XmlName(f)
                Dim t As Type = f.FieldType
                Dim a As XAttribute = e.Attribute(n)
                Dim c As XElement = e.Element(n)
                If a IsNot Nothing AndAlso t.IsArray Then
                    Dim parts() As String = a.Value.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
                    Dim arr As Array = Array.CreateInstance(t.GetElementType(), parts.Length)
                    For i As Integer = 0 To parts.Length - 1
                        arr.SetValue(Parse(parts(i), t.GetElementType()), i)
                    Next
                    f.SetValue(o, arr)
                ElseIf a IsNot Nothing Then
                    f.SetValue(o, Parse(a.Value, t))
                ElseIf c Is Nothing Then
                ElseIf GetType(IDictionary(Of String, String)).IsAssignableFrom(t) Then
                    Dim d As IDictionary(Of String, String) = DirectCast(f.GetValue(o), IDictionary(Of String, String))
                    d.Clear()
                    For Each i As XElement In c.Elements()
                        d(i.Attribute("key").Value) = i.Attribute("value").Value
                    Next
                ElseIf GetType(IList).IsAssignableFrom(t) Then
                    Dim l As IList = DirectCast(f.GetValue(o), IList)
                    l.Clear()
                    For Each i As XElement In c.Elements()
                        Dim itemType As Type = GetType(ModelXml).Assembly.GetType("VSDSupport." & i.Name.LocalName)
                        l.Add(ReadInto(i, Activator.CreateInstance(itemType)))
                    Next
                ElseIf f.GetValue(o) IsNot Nothing Then
                    ReadInto(c, f.GetValue(o))
                Else
                    f.SetValue(o, ReadInto(c, Activator.CreateInstance(t)))
                End If
            Next
            Return o
        End Function

        ''' <summary>A deep copy of o.</summary>
        Function Copy(Of T As New)(o As T) As T
            Return DirectCast(ReadInto(ToXml(o), New T), T)
        End Function

        Sub Save(x As XElement, path As String)
            Using w As IO.StreamWriter = IO.File.CreateText(path)
                x.Save(w)
            End Using
        End Sub

        Function Load(path As String) As XElement
            Using r As IO.StreamReader = IO.File.OpenText(path)
                Return XElement.Load(r)
            End Using
        End Function
    End Module

End Namespace

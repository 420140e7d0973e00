' Filename helpers: the startup folder, a check for characters not allowed in Windows filenames,
' and a substitution of such characters.
Imports System.Text.RegularExpressions

Module Path

    Public Function AppPath() As String
        Return System.Windows.Forms.Application.StartupPath
    End Function
    Function IsFilenameValid(ByVal inputFileName As String) As Boolean
        ' Matches any of \ / : * ? " < > |, with the quote added by Convert.ToChar(34); one match
        ' makes the name invalid.
        Return Not Regex.Match(inputFileName, "[\\\/\:\*\?\" + Convert.ToChar(34) + "\<\>\|]").Success
    End Function
    Function cleanFileName(ByVal inputFileName As String) As String
    End Function

    Function cleanName(ByVal name As String) As String
        Dim f As String
        f = name
        ' Each listed character becomes an underscore, e.g. "a:b[1]" becomes "a_b_1_".
        f = Replace(f, "[", "_")
        f = Replace(f, "\", "_")
        f = Replace(f, "/", "_")
        f = Replace(f, ":", "_")
        f = Replace(f, "*", "_")
        f = Replace(f, Chr(34), "_")
        f = Replace(f, "<", "_")
        f = Replace(f, ">", "_")
        f = Replace(f, "|", "_")
        f = Replace(f, "]", "_")
        Return f
    End Function
End Module

' Loads a text file into a lookup keyed by the number that starts each line. The value is the rest
' of the line after its first space, cleaned by ReplaceNonAlphaChars.
Imports System.IO
Imports System.Text

Public Class DictValStrings
    Inherits Dictionary(Of Integer, String)

    Sub New(ByVal filepath As String)
        Dim alllines As String() = File.ReadAllLines(filepath)
        Dim uniqKey As Integer
        Dim uniqValue As String
        Dim i As Integer
        For i = 0 To alllines.Length - 1
            ' Val reads only a leading number, so a line without one gives 0 and is skipped; for a
            ' repeated key only the first line is kept.
            uniqKey = CInt(Val(alllines(i)))
            If uniqKey > 0 AndAlso Not Me.ContainsKey(uniqKey) Then
                ' With no space, IndexOf returns -1 and Substring(0) keeps the whole line. For
                ' example, "12 foo bar" gives key 12 and value "foo bar".
                Dim firstSpaceIndex As Integer = alllines(i).Trim().IndexOf(" "c)
                uniqValue = DictValStrings.ReplaceNonAlphaChars(alllines(i).Trim().Substring(firstSpaceIndex + 1).Trim())
                Me.Add(uniqKey, uniqValue)
            End If
        Next
    End Sub

    Public Shared Function ReplaceNonAlphaChars(ByVal s As String) As String
        Dim replacedString As New StringBuilder()
        Dim chsingle As Char
        For Each chsingle In s.ToCharArray
            If Char.IsLetterOrDigit(chsingle) OrElse chsingle = "." OrElse chsingle = "#" OrElse chsingle = "-" OrElse chsingle = "+" Then
                replacedString.Append(chsingle)
            Else
                ' Characters are replaced rather than dropped, so length is kept; "a/b" becomes "a
                ' b".
                replacedString.Append(" "c)
            End If
        Next
        Return replacedString.ToString()
    End Function
End Class

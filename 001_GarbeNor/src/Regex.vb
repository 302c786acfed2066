Imports System.Text.RegularExpressions
''' <summary>
''' Thin wrappers over the framework regex engine that never throw; failures give an empty result.
''' </summary>
Public Class Regex
    ''' <summary>
    ''' Get a string from a string.
    ''' </summary>
    ''' <param name="content">content</param>
    ''' <param name="regexp">regexp</param>
    Public Shared Function getString(ByVal content As String, ByVal regexp As String) As String
        ' An invalid pattern or null content is swallowed here and the method returns "".
        Try
            ' Matching ignores case, and only the first match is used, trimmed.
            For Each match As Match In System.Text.RegularExpressions.Regex.Matches(content, regexp, RegexOptions.IgnoreCase)
                Return match.Value.Trim()
            Next
        Catch ex As Exception
        End Try
        Return ""
    End Function
    ''' <summary>
    ''' Casting to an arraylist.
    ''' </summary>
    ''' <param name="content">content</param>
    ''' <param name="regexp">regexp</param>
    Public Shared Function getArrayList(ByVal content As String, ByVal regexp As String) As ArrayList
        Dim arrayList As New ArrayList()
        Try
            ' Matching here is case-sensitive, unlike getString.
            For Each match As Match In System.Text.RegularExpressions.Regex.Matches(content, regexp)
                arrayList.Add(match.Value.Trim())
            Next
        Catch ex As Exception
        End Try
        Return arrayList
    End Function
End Class

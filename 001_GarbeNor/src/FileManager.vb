' Opens URLs, files and folders through the shell and swallows every exception, so a failed launch
' does nothing visible. BrowseAndSeletedFile highlights an existing file in Explorer. Otherwise it
' falls back to OpenFolder on the parent, which creates that folder when missing.
Imports System.IO
Public Class FileManager

    Public Shared Sub OpenURL(ByVal url As String)
        Try
            Process.Start(url)
        Catch ex As Exception
        End Try
    End Sub

    Public Shared Sub OpenFile(ByVal FullName As String)
        Try
            Process.Start(FullName)
        Catch ex As Exception
        End Try
    End Sub

    Public Shared Sub OpenFolder(ByVal path As String)
        Try
            If Not Directory.Exists(path) Then
                Directory.CreateDirectory(path)
            End If
            Process.Start(path)
        Catch ex As Exception
        End Try
    End Sub

    Public Shared Sub BrowseAndSeletedFile(ByVal file As String)
        Try
            ' Collapses doubled backslashes, so C:\\a\\b.txt becomes C:\a\b.txt.
            file = file.Replace("\\", "\")
            Dim arg As String
            arg = "explorer /select,""" + file + """"
            If (System.IO.File.Exists(file)) Then
                Try
                    Shell(arg, AppWinStyle.NormalFocus)
                Catch ex As Exception
                End Try
            Else
                OpenFolder(Directory.GetParent(file).FullName)
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class

' Finds translation files in a Lang folder beside the executable and exposes them as a shared
' array of LanguageInfo entries, built the first time Languages is read. InitLanguage reads each
' .xml file's display name from its root element and pairs it with a same-named .png image when
' one exists. Files that fail to load are skipped without error.
Imports System.IO
Imports System.Xml

Public Class LanguageInfo
    Public Property DisplayName As String = "English"
    Public Property Image As Image = Nothing
    Public Property ImageFullName As String = ""
    Public Property FileSafeName As String = "English"
    Public Property FileFullName As String = ""

    Public Shared ReadOnly Property LanguageDirectory As String
        Get
            Return Path.Combine(System.Windows.Forms.Application.StartupPath, "Lang")
        End Get
    End Property

    Private Shared _Languages As LanguageInfo() = Nothing
    Public Shared ReadOnly Property Languages As LanguageInfo()
        Get
            ' A missing folder, or a folder with no readable file, leaves _Languages as Nothing.
            ' Every later read then rescans the folder, and callers get Nothing rather than an
            ' empty array.
            If _Languages Is Nothing Then InitLanguage()
            Return _Languages
        End Get
    End Property

    Private Shared Sub InitLanguage()
        Try

            If Not Directory.Exists(LanguageDirectory) Then
                Return
            End If

            Dim pathArr As String() = Directory.GetFiles(LanguageDirectory)
            Dim index As Integer = 0
            For Each filePath As String In pathArr
                ' The extension is lowercased before the comparison, so a name such as Fr.XML also
                ' matches.
                If Path.GetExtension(filePath).ToLower() = ".xml" Then
                    Try
                        ' Load lang
                        Dim langFileSafeName As String = Path.GetFileNameWithoutExtension(filePath)
                        Dim xml As New XmlDocument
                        xml.Load(filePath)

                        Dim displayNameNode As XmlNode = xml.SelectSingleNode("/Zenvitor")
                        ' A missing Zenvitor root or LangName attribute throws here, and the inner
                        ' Catch skips that file.
                        Dim displayName As String = displayNameNode.Attributes("LangName").Value.Trim()

                        ' Load Image
                        Dim img As Image = Nothing
                        ' ImageFullName keeps this path even when no .png exists, so callers
                        ' should test Image rather than the path.
                        Dim imageFullPath As String = Path.Combine(LanguageDirectory, Path.GetFileNameWithoutExtension(filePath) & ".png")
                        If File.Exists(imageFullPath) Then
                            img = Image.FromFile(imageFullPath)
                        End If

                        ' The array grows by one for each parsed file, and index advances only
                        ' after success. With three files and a broken second one, the result has
                        ' two elements and no gap.
                        ReDim Preserve _Languages(index)

                        _Languages(index) = New LanguageInfo()
                        With Languages(index)
                            .DisplayName = displayName
                            .FileSafeName = langFileSafeName
                            .Image = img
                            .FileFullName = filePath
                            .ImageFullName = imageFullPath
                        End With

                        index += 1
                    Catch ex As Exception
                    End Try
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

End Class

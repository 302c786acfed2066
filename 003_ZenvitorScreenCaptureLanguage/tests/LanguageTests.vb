Imports System.Drawing
Imports System.IO
Imports System.Reflection
Imports System.Xml
Imports Xunit

Public Class LanguageTests
    ''' <summary>
    ''' Read once into one array, so Defaults and every Current() list the properties in the same
    ''' order and can be compared index by index.
    ''' </summary>
    Private Shared ReadOnly Strings As PropertyInfo() = GetType(Lang).GetProperties(BindingFlags.Public Or BindingFlags.Static)
    ' Lang's text before any language is loaded.
    Private Shared ReadOnly Defaults As String()
    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test starts counting at zero.
    ''' </summary>
    Private changedCount As Integer = 0

    ' Languages is read only once, so every language file is written before any test runs.
    Shared Sub New()
        ' Captured before any file is written or language changed, so this holds Lang's built-in
        ' text.
        Defaults = Current()
        Dim folder As String = LanguageInfo.LanguageDirectory
        Dim doc As New XmlDocument
        doc.Load(Path.Combine(folder, "English.xml"))
        doc.DocumentElement.SetAttribute("LangName", "Pseudo Lang")
        ' The XPath selects every element that carries any attribute; the root is skipped so
        ' LangName keeps "Pseudo Lang".
        For Each element As XmlElement In doc.DocumentElement.SelectNodes("//*[@*]")
            If element IsNot doc.DocumentElement Then
                For Each attribute As XmlAttribute In element.Attributes
                    ' "Daily" becomes "  ~Daily~  ". The tests expect "~Daily~", so loading
                    ' evidently trims the spaces, and the tilde text proves each string came from
                    ' this file.
                    attribute.Value = "  ~" & attribute.Value & "~  "
                Next
            End If
        Next
        doc.Save(Path.Combine(folder, "Pseudo.xml"))
        Using flag As New Bitmap(4, 3)
            flag.Save(Path.Combine(folder, "Pseudo.png"), Imaging.ImageFormat.Png)
        End Using

        ' This continues from the pseudo document, so NoOptional keeps the tilde text but lacks
        ' these schedule attributes.
        Dim schedule As XmlElement = doc.SelectSingleNode("/Zenvitor/Schedule")
        For Each attributeName As String In New String() {"DailyTask", "Repeat", "RepeatStopManually", "RepeatStopAtCount", "WeeksOn", "Weeks", "AtTimeEveryDay"}
            schedule.RemoveAttribute(attributeName)
        Next
        schedule.SetAttribute("TaskName", "Taakname")
        doc.DocumentElement.SetAttribute("LangName", "No Optional")
        doc.Save(Path.Combine(folder, "NoOptional.xml"))

        ' These three files (wrong root, no LangName, wrong extension) must be left out of
        ' Languages, which the first test checks by expecting exactly three entries.
        File.WriteAllText(Path.Combine(folder, "OtherRoot.xml"), "<Other LangName=""Other"" />")
        File.WriteAllText(Path.Combine(folder, "NoName.xml"), "<Zenvitor />")
        File.WriteAllText(Path.Combine(folder, "Notes.txt"), "<Zenvitor LangName=""Notes"" />")
    End Sub

    Private Shared Function Current() As String()
        Return Strings.Select(Function(p) CStr(p.GetValue(Nothing))).ToArray()
    End Function

    ''' <summary>
    ''' Lang's event is shared, so the handler is attached only around this call; otherwise handlers
    ''' would pile up across tests and inflate the count.
    ''' </summary>
    Private Sub Change(ByVal name As String)
        AddHandler Lang.OnLanguageChanged, AddressOf Changed
        Lang.ChangeLanguage(name)
        RemoveHandler Lang.OnLanguageChanged, AddressOf Changed
    End Sub

    Private Sub Changed()
        changedCount += 1
    End Sub

    <Fact>
    Public Sub LanguagesListsReadableFilesWithFlags()
        ' Sorted by file name because the listing order is not relied on; English has no png, so
        ' its Image is Nothing.
        Dim languages = LanguageInfo.Languages.OrderBy(Function(l) l.FileSafeName).ToArray()
        Assert.Equal(New String() {"English", "NoOptional", "Pseudo"}, languages.Select(Function(l) l.FileSafeName))
        Assert.Equal(New String() {"English", "No Optional", "Pseudo Lang"}, languages.Select(Function(l) l.DisplayName))
        Assert.Null(languages(0).Image)
        Assert.Equal(New Size(4, 3), languages(2).Image.Size)
        Assert.Equal(Path.Combine(LanguageInfo.LanguageDirectory, "Pseudo.png"), languages(2).ImageFullName)
    End Sub

    <Fact>
    Public Sub ChangeLanguageSetsEveryStringAndBack()
        Change("Pseudo")
        Assert.Equal(Defaults.Select(Function(text) "~" & text & "~"), Current())
        ' Returning to English restores exactly the defaults, so English.xml holds the same text
        ' as Lang's built-in values.
        Change("English")
        Assert.Equal(Defaults, Current())
        Assert.Equal(2, changedCount)
    End Sub

    <Fact>
    Public Sub MissingOptionalAttributesKeepTheirText()
        Change("Pseudo")
        ' Pseudo is loaded first so that the attributes missing from NoOptional visibly keep their
        ' tilde text rather than the defaults.
        Change("NoOptional")
        Assert.Equal("Taakname", Lang.scheduleTaskName)
        Assert.Equal("~Daily~", Lang.scheduleTriggerDaily)
        Assert.Equal("~At [#Time#] every day~", Lang.scheduleAtTimeEveryDay)
    End Sub

    <Fact>
    Public Sub LanguageWithoutFileChangesNothing()
        Change("Pseudo")
        Dim before As String() = Current()
        ' No Klingon file exists, so the strings stay as Pseudo left them, yet the count of 2
        ' shows the event still fires for this call.
        Change("Klingon")
        Assert.Equal(before, Current())
        Assert.Equal(2, changedCount)
    End Sub

    <Fact>
    Public Sub LangCodes()
        Assert.Equal("de", Lang.getLangCode("German"))
        Assert.Equal("nl", Lang.getLangCode("Dutch"))
        Assert.Equal("nl", Lang.getLangCode("Nederlands"))
        Assert.Equal("tw", Lang.getLangCode("ChineseTraditional"))
        ' An unknown name falls back to "en"; Dutch maps to "nl" under both its English and native
        ' names.
        Assert.Equal("en", Lang.getLangCode("Klingon"))
    End Sub

End Class

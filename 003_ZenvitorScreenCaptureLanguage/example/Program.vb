Imports Zenvitor.ScreenCaptureLanguage

' Lists the language files in the Lang folder beside this program, then switches to the
' language named as the argument (English when none).
Module Program
    Sub Main(ByVal args As String())
        Console.WriteLine("Languages in " & LanguageInfo.LanguageDirectory & ":")
        If LanguageInfo.Languages IsNot Nothing Then
            For Each language As LanguageInfo In LanguageInfo.Languages
                Console.WriteLine("  {0} ({1}, code {2})", language.DisplayName, language.FileSafeName, Lang.getLangCode(language.FileSafeName))
            Next
        End If
        AddHandler Lang.OnLanguageChanged, AddressOf LanguageChanged
        Lang.ChangeLanguage(If(args.Length > 0, args(0), "English"))
    End Sub

    Private Sub LanguageChanged()
        Console.WriteLine("Language changed:")
        Console.WriteLine("  " & Lang.commOptions & " / " & Lang.commOuputFolder & " / " & Lang.btnOK & " / " & Lang.btnCancel)
        Console.WriteLine("  " & Lang.scheduleTriggerDaily & " / " & Lang.optionsCaptureMouseCursor & " / " & Lang.editorHighLightPencil)
        Console.WriteLine("  " & Lang.regTrialVersion & " / " & Lang.uploadPassswordTips & " / " & Lang.ScreenshotModeQucik)
    End Sub
End Module

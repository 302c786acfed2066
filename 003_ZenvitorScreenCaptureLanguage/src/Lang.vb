' Holds every user-visible interface string as a shared, writable property that starts with an
' English default, so any code can read the current text without creating an instance.
' ChangeLanguage replaces those defaults with attributes read from an XML file named after a
' language code in LanguageInfo.LanguageDirectory. Each group of properties comes from one XML
' element under the document root. When loading finishes, ChangeLanguage raises the shared
' OnLanguageChanged event so subscribers can re-read the properties and refresh their text.
' getLangCode maps a language display name to a short code such as "de" or "pt". Because the
' values are shared state, each load overwrites what the previous one set, and the few optional
' strings a file omits keep whatever value they last held.
Imports System.Xml

''' <summary>
''' Interface strings, replaced from a language XML file when the language changes
''' </summary>
Public Class Lang

#Region "Language Translator"
    ''' <summary>
    ''' Maps a language display name to a short code by exact string match. Several names share one
    ''' code: "Portuguese" and "PortugueseBrazil" both give "pt", and "Dutch" and "Nederlands" both
    ''' give "nl".
    ''' </summary>
    Public Shared Function getLangCode(ByVal langName As String) As String

        Select Case langName
            Case "French"
                Return "fr"
            Case "German"
                Return "de"
            Case "Italian"
                Return "it"
            Case "Spanish"
                Return "es"
            Case "PortugueseBrazil", "Portuguese"
                Return "pt"
            Case "Dutch", "Nederlands"
                Return "nl"
            ' Both spellings are accepted as they stand and map to the same "jp" code.
            Case "Janpanese", "Japanese"
                Return "jp"
            ' Each Chinese variant has its own code, "hk" or "tw". No bare "Chinese" name is
            ' listed, so that name would fall through to "en".
            Case "ChineseSimplified"
                Return "hk"
            Case "ChineseTraditional"
                Return "tw"
            ' Fallback for any unlisted name, for example "English" or "Russian", so the function
            ' never returns Nothing or an unknown code.
            Case Else
                Return "en"
        End Select

    End Function
#End Region

#Region "Comm"

    ''' <summary>
    ''' Strings for shared menus, status text and dialogs. Each default is shown until
    ''' ChangeLanguage loads a file. Every property in this group is read from a required attribute
    ''' of the Comm element, and a file lacking any one of them stops the load at that point.
    ''' </summary>
    Public Shared Property commRegionFullScreen As String = "Full Screen"
    Public Shared Property commOptions As String = "Options"
    Public Shared Property commHelp As String = "Help"
    Public Shared Property commOnlineSupport As String = "Online Support"
    Public Shared Property commUpdates As String = "Check for Updates"
    Public Shared Property commAbout As String = "About"
    Public Shared Property commLanguage As String = "Language"
    Public Shared Property commTools As String = "Tools"
    Public Shared Property commSize As String = "Size"
    Public Shared Property commExit As String = "Exit"
    Public Shared Property commScreenshot As String = "Screenshot"
    Public Shared Property commReady As String = "Ready"
    Public Shared Property commWidth As String = "Width"
    Public Shared Property commHeight As String = "Height"
    ''' <summary>
    ''' Text between [# and #] is a placeholder token. This class stores and loads it verbatim and
    ''' does no substitution, so whatever displays the string must replace the token itself.
    ''' </summary>
    Public Shared Property commShareOn As String = "Share to [#Twitter#]"
    Public Shared Property commHotkey As String = "Hotkey"
    ''' <summary>
    ''' Loaded from the attribute "OuputFolder", spelled as the property is, so the XML file must
    ''' use that exact attribute name.
    ''' </summary>
    Public Shared Property commOuputFolder As String = "Output"
    Public Shared Property commFileName As String = "File name"
    Public Shared Property commFormat As String = "Format"
    Public Shared Property commSaveAs As String = "Save As"

    Public Shared Property commBrowseFolder As String = "Browse for output folder..."
    Public Shared Property commPaused As String = "Paused"
    Public Shared Property commLoading As String = "Loading"
    Public Shared Property commDelay As String = "Delay"
    Public Shared Property commSeconds As String = "seconds"
    ''' <summary>
    ''' Defaults are plain literals; a language file may supply any text, including an empty
    ''' attribute, which is then used as is after trimming.
    ''' </summary>
    Public Shared Property commCopiedToClipboard As String = "The content has been copied to clipboard."

    Public Shared Property commFileInformation As String = "File information"
    Public Shared Property commRemoveConfirm As String = "Are you sure you want to remove it?"
    Public Shared Property commStopConfirm As String = "Are you sure you want to stop it now?"
    Public Shared Property commLearnMore As String = "learn more about it"
    Public Shared Property commDontShowAgain As String = "Don't show this again"
    Public Shared Property commFinished As String = "Finished"
    Public Shared Property commHotkeyRegisterError As String = "Hot key is already registered by other application:"
    Public Shared Property commHotkeyChangeAsk As String = "Do you want to change another hotkey now?"
    ''' <summary>
    ''' Same [#AppName#] token as commIsStillRunning; both are loaded as written, with the token
    ''' intact.
    ''' </summary>
    Public Shared Property commOpenMainWindow As String = "Open [#AppName#]"
    Public Shared Property commResetWarnings As String = "All dialog warnings have been reset!"
    Public Shared Property commCloseActionTitle As String = "Close button action"
    Public Shared Property commCloseActionMinimizeToSystemTray As String = "Minimize to system tray"
    Public Shared Property commCloseActionExitProgram As String = "Exit program"
    Public Shared Property commIsStillRunning As String = "The [#AppName#] is still running..."
    Public Shared Property commForum As String = "Forum"
    ''' <summary>
    ''' The Faild* properties are matched by attributes spelled the same way in the file
    ''' (FaildSaveFile, FaildCopyToClipboard, FaildPrintImage, FaildCaptureImage).
    ''' </summary>
    Public Shared Property commFaildSaveFile As String = "Failed to save image to file"
    Public Shared Property commFaildCopyToClipboard As String = "Failed to copy image to clipboard"
    Public Shared Property commFaildPrintImage As String = "Failed to print image"
    Public Shared Property commFaildCaptureImage As String = "Failed to capture image"
    Public Shared Property commCaptureImageTips As String = "Click and drag for a region"
    Public Shared Property commScreenshotCopiedTips As String = "Your screenshot has been copied to clipboard"

#End Region

#Region "Button"

    ''' <summary>
    ''' Button captions, loaded from the Button element. Some attribute names here also appear on
    ''' other elements (ResetWarnings, Shutdown). These do not clash, because each is looked up only
    ''' on its own element.
    ''' </summary>
    Public Shared Property btnConvert As String = "Convert"
    Public Shared Property btnClose As String = "Close"
    Public Shared Property btnOK As String = "OK"
    Public Shared Property btnCancel As String = "Cancel"
    Public Shared Property btnRegister As String = "Register"
    ''' <summary>
    ''' The default text reads "Buy Now", but the attribute it is loaded from is "OrderNow",
    ''' matching the property name rather than the text.
    ''' </summary>
    Public Shared Property btnOrderNow As String = "Buy Now"
    Public Shared Property btnPause As String = "Pause"
    Public Shared Property btnResume As String = "Resume"
    Public Shared Property btnCreate As String = "Create"
    Public Shared Property btnRemove As String = "Remove"
    Public Shared Property btnDelete As String = "Delete"
    Public Shared Property btnDeleteFromDisk As String = "Delete from hard disk"
    Public Shared Property btnClear As String = "Clear"
    Public Shared Property btnAdd As String = "Add"
    Public Shared Property btnOpenFolder As String = "Open folder"
    Public Shared Property btnStop As String = "Stop"
    Public Shared Property btnStart As String = "Start"
    Public Shared Property btnShutdown As String = "Shut down"
    Public Shared Property btnEdit As String = "Edit"
    Public Shared Property btnCopyToClipboard As String = "Copy to clipboard"
    Public Shared Property btnYes As String = "Yes"
    Public Shared Property btnNo As String = "No"
    Public Shared Property btnEvaluate As String = "Evaluate"
    Public Shared Property btnReset As String = "Reset"
    Public Shared Property btnRename As String = "Rename"
    Public Shared Property btnSelectAll As String = "Select all"
    Public Shared Property btnSettings As String = "Settings"
    Public Shared Property btnResetWarnings As String = "Reset dialog warnings"
    Public Shared Property btnViewLogs As String = "View logs"
    Public Shared Property btnFeedback As String = "Feedback"
    Public Shared Property btnSave As String = "Save"
    Public Shared Property btnReCapture As String = "Re-Capture"
    Public Shared Property btnSendEmail As String = "Send Email"
    Public Shared Property btnUpload As String = "Upload"
    Public Shared Property btnPrint As String = "Print"
    Public Shared Property btnShare As String = "Share"
    Public Shared Property btnTakeScreenshot As String = "Take screenshot"
    ''' <summary>
    ''' Loaded from the attribute "Minimizetray" with that exact casing. XML attribute names are
    ''' case-sensitive, so "MinimizeTray" would not match.
    ''' </summary>
    Public Shared Property btnMinimizetray As String = "Minimize to tray"

#End Region

#Region "Schedule"

    ''' <summary>
    ''' Scheduling strings from the Schedule element. Most are required there, but the
    ''' daily-trigger, repeat, weekday and every-day texts are optional. When a file omits them they
    ''' keep their current value.
    ''' </summary>
    Public Shared Property scheduleScheduleTask As String = "Schedule Task"
    Public Shared Property scheduleCreateScheduleTask As String = "Create schedule tasks"

    Public Shared Property scheduleCreateTask As String = "Create task"
    Public Shared Property scheduleTaskName As String = "Task name"
    Public Shared Property scheduleTrigger As String = "Trigger"
    ''' <summary>
    ''' Loaded from the attribute "DailyTask", not "TriggerDaily", and only when that attribute
    ''' exists.
    ''' </summary>
    Public Shared Property scheduleTriggerDaily As String = "Daily"
    Public Shared Property scheduleStartTime As String = "Start time"
    Public Shared Property scheduleStopTime As String = "Stop time"
    Public Shared Property scheduleAction As String = "Action"
    Public Shared Property scheduleTaskList As String = "Task list"
    Public Shared Property scheduleSelectRegion As String = "Select region"
    Public Shared Property scheduleRecordFullScreen As String = "Record full screen"
    Public Shared Property scheduleRecordCustomArea As String = "Record custom area"
    Public Shared Property scheduleRecordOnlyAudio As String = "Record only audio"
    Public Shared Property scheduleShutdown As String = "Shut down after recording"
    Public Shared Property scheduleRepeat As String = "Repeat recording"
    Public Shared Property scheduleRepeatStopManually As String = "Stop recording manually"
    Public Shared Property scheduleRepeatStopAtCount As String = "Repeat count"
    Public Shared Property scheduleWeeksOn As String = "Weeks on"
    ''' <summary>
    ''' One string holding seven comma-separated day names, Sunday first. It is loaded whole without
    ''' splitting or checking, so a translation's count and order of names pass through unchanged.
    ''' </summary>
    Public Shared Property scheduleWeeks As String = "Sunday, Monday, Tuesday, Wednesday, Thursday, Friday, Saturday"
    ''' <summary>
    ''' The [#Time#] token stays in both the default and any loaded text; nothing in this class
    ''' fills it.
    ''' </summary>
    Public Shared Property scheduleAtTimeEveryDay As String = "At [#Time#] every day"

    Public Shared Property scheduleEnterTaskName As String = "Please enter task name."
    ''' <summary>
    ''' The 3-second figure is only message text; no check in this class enforces it.
    ''' </summary>
    Public Shared Property scheduleDurationError As String = "The duration must greater than 3 second."
    Public Shared Property scheduleStartTimeError As String = "The start time must greater than now."
    Public Shared Property scheduleStopTimeError As String = "The stop time must greater start time."
    Public Shared Property scheduleNoScheduleTask As String = "No schedule task"
    ''' <summary>
    ''' Carries a [#seconds#] token that is kept verbatim for whatever displays the countdown.
    ''' </summary>
    Public Shared Property scheduleClosestTaskCountdown As String = "The closest schedule task remains [#seconds#]"

#End Region

#Region "options"

    ''' <summary>
    ''' Unlike the other groups, these come from attributes of the child elements General, Hotkey
    ''' and Capture under Options. The attribute name Title recurs in each child.
    ''' </summary>
    Public Shared Property optionsGeneralTitle As String = "General"
    Public Shared Property optionsGeneralAutoStart As String = "Run with Windows starts"
    Public Shared Property optionsGeneralConfirmQuit As String = "Confirm to quit application"

    Public Shared Property optionsHotkeyTitle As String = "Enable Hotkey"
    Public Shared Property optionsHotkeyScreenshot As String = "Screenshot"

    Public Shared Property optionsCaptureTitle As String = "Capture"
    Public Shared Property optionsCaptureMouseCursor As String = "Capture mouse cursor"
    Public Shared Property optionsCaptureHide As String = "Hide before capturing"
    ''' <summary>
    ''' The unit "(seconds)" is part of the label text itself, so a translation carries its own unit
    ''' wording.
    ''' </summary>
    Public Shared Property optionsCaptureDelay As String = "Delay before capturing (seconds)"
    Public Shared Property optionsCaptureConfirmBeforeUpload As String = "Confirm before upload image"
    Public Shared Property optionsCaptureShowTips As String = "Show tips while capturing images"

#End Region

#Region "EidtTools"
    ''' <summary>
    ''' Editor tool names, loaded from the PaintEdit element, whose name differs from this region's
    ''' label.
    ''' </summary>
    Public Shared Property editorRectangle As String = "Rectangle"
    Public Shared Property editorEllipse As String = "Ellipse"
    Public Shared Property editorArrow As String = "Arrow"
    Public Shared Property editorPencil As String = "Pencil"
    Public Shared Property editorHighLight As String = "High Light"
    Public Shared Property editorText As String = "Write Text"
    Public Shared Property editorUndo As String = "Undo"
    Public Shared Property editorZoomIn As String = "Zoom in"
    Public Shared Property editorZoomOut As String = "Zoom out"
    Public Shared Property editorLine As String = "Line"
    Public Shared Property editorCurveArrow As String = "Curve Arrow"
    Public Shared Property editorBlur As String = "Blur"
    Public Shared Property editorBlurPixelate As String = "Pixelate"
    Public Shared Property editorBlurSmooth As String = "Smooth"
    ''' <summary>
    ''' Same default text as editorRectangle and editorPencil, but loaded from separate attributes
    ''' (HighLightRectangle and HighLightPen). A translation can therefore word the highlight
    ''' variants differently.
    ''' </summary>
    Public Shared Property editorHighLightRectangle As String = "Rectangle"
    Public Shared Property editorHighLightPencil As String = "Pencil"
    ''' <summary>
    ''' The three line widths load from attributes named just Thin, Medium and Thick, without the
    ''' Line prefix.
    ''' </summary>
    Public Shared Property editorLineThin As String = "Thin"
    Public Shared Property editorLineMedium As String = "Medium"
    Public Shared Property editorLineThick As String = "Thick"
#End Region

#Region "Register"
    ''' <summary>
    ''' Registration and trial texts from the Register element; every attribute in this group is
    ''' required.
    ''' </summary>
    Public Shared Property regTrialVersion As String = "This is a trial version"
    ''' <summary>
    ''' Built from two literals joined with &amp; and a line continuation, so the default is a
    ''' single line. A loaded value replaces it whole.
    ''' </summary>
    Public Shared Property regTips As String = "After registration, the program enables you to fully employ all its functions, keep you informed" & _
                                         " about upgrades as well as new information of our products."

    Public Shared Property regNote As String = "Note: E-mail address is case-sensitive."

    Public Shared Property regEmailAddress As String = "Email Address:"
    Public Shared Property regLicenseCode As String = "License Code:"
    Public Shared Property regThankYou As String = "Thank you for your register"
    ''' <summary>
    ''' The bracketed token in this default is kept verbatim; no replacement happens in this class.
    ''' </summary>
    Public Shared Property regRegistredFor As String = "Registred for [#email@email.com#]"
    Public Shared Property regInvalidLicense As String = "The license code is invalid, or does not match this version!"
    ''' <summary>
    ''' The [#NewLine#] token sits between the two sentences as literal text. The message only
    ''' breaks into two lines if the displaying code replaces the token.
    ''' </summary>
    Public Shared Property regInvalidEmail As String = "Invalid Email address!" & "[#NewLine#]" & "Please make sure you enter a correct E-mail address."

    Public Shared Property regChangeLicense As String = "Change license"
    Public Shared Property regTechnicalSupport As String = "Technical support:"

    Public Shared Property regTrialVersionReminder As String = "Trial version reminder"
    Public Shared Property regTrialVersionLimitation As String = "The trial version you are using has the following limitation:"
    Public Shared Property regTrialVersionLimitation1 As String = "All recorded videos will have a watermark."
    Public Shared Property regTrialVersionLimitation2 As String = "You are limited to record 3 minutes video."
    Public Shared Property regTrialVersionLimitation3 As String = "At most 1 minute of every file will be converted."
    ''' <summary>
    ''' Loaded from the attributes Benefits and Benefits1 through Benefits5, not from names matching
    ''' the properties.
    ''' </summary>
    Public Shared Property regRegistredVersionBenefits As String = "Purchase now and get these benefits:"
    Public Shared Property regRegistredVersionBenefits1 As String = "You will not see reminders any more."
    Public Shared Property regRegistredVersionBenefits2 As String = "All trial version limitations will be removed."

    Public Shared Property regRegistredVersionBenefits3 As String = "Free updates within the same major version."
    Public Shared Property regRegistredVersionBenefits4 As String = "Free lifetime technical support via e-mail."
    Public Shared Property regRegistredVersionBenefits5 As String = "30-day money back guarantee"
#End Region

#Region "Update"
    ''' <summary>
    ''' Read from the Updates element, whose name differs from this region's label.
    ''' </summary>
    Public Shared Property updateLatestVersion As String = "You are using the latest version!"
#End Region

#Region "Upload"
    ''' <summary>
    ''' Carries a [#Website#] token left for the displaying code to fill.
    ''' </summary>
    Public Shared Property uploadTitle As String = "Save on [#Website#]"
    Public Shared Property uploadSecurityTips As String = "Your files are 100% safe with security protection"
    Public Shared Property uploadTitleTips As String = "You may set a name for this image"
    ''' <summary>
    ''' The property is spelled uploadPassswordTips, but its attribute in the file is
    ''' "PasswordTips".
    ''' </summary>
    Public Shared Property uploadPassswordTips As String = "Require visitors to enter password to view your image"
    Public Shared Property uploadOptional As String = "Optional"
    Public Shared Property uploadOptionalTitle As String = "Title"
    Public Shared Property uploadOptionalPassword As String = "Password"
    Public Shared Property uploadUploading As String = "Uploading"

#End Region

#Region "screenshot mode"
    ''' <summary>
    ''' Loaded from the attribute "Qucik", so the file must use that spelling for the value to be
    ''' found.
    ''' </summary>
    Public Shared Property ScreenshotModeQucik As String = "Quick Screenshot"
    ''' <summary>
    ''' Both tips share the same default text with a [#Hotkey#] token. They load from separate
    ''' attributes, QuickTips and AdvancedTips, so each mode's wording can differ.
    ''' </summary>
    Public Shared Property ScreenshotModeQuickTips As String = "Press [#Hotkey#] or click here"
    Public Shared Property ScreenshotModeAdvanced As String = "Advanced Screenshot"
    Public Shared Property ScreenshotModeAdvancedTips As String = "Press [#Hotkey#] or click here"
#End Region

#Region "Change language"

    ''' <summary>
    ''' Raised at the end of every ChangeLanguage call that does not throw, including when no file
    ''' was found; handlers are expected to re-read the shared properties. As a shared event, it is
    ''' subscribed with AddHandler Lang.OnLanguageChanged, and handlers stay attached until removed.
    ''' </summary>
    Public Shared Event OnLanguageChanged()

    ''' <summary>
    ''' Replaces the shared strings from "&lt;Lang&gt;.xml" in LanguageInfo.LanguageDirectory and
    ''' notifies subscribers; for example, ChangeLanguage("de") reads de.xml there. Sections load in
    ''' a fixed order and each assignment takes effect at once. A missing element or required
    ''' attribute throws partway through: earlier sections stay in the new language, later ones keep
    ''' their old text, and OnLanguageChanged is not raised.
    ''' </summary>
    Public Shared Sub ChangeLanguage(ByVal Lang As String)

        ' Every failure below lands in the single Catch at the end, whether from file access,
        ' malformed XML or a missing node.
        Try


            ' Path.Combine joins the directory and "<Lang>.xml"; Lang is used exactly as passed
            ' in.
            Dim filPath As String = System.IO.Path.Combine(LanguageInfo.LanguageDirectory, Lang & ".xml")
            ' When the file is absent nothing is loaded, yet execution still reaches RaiseEvent,
            ' so subscribers refresh with the strings they already had.
            If System.IO.File.Exists(filPath) Then
                Dim doc As New XmlDocument
                ' With no resolver, external DTDs or entities referenced by the file are not
                ' fetched; only the file itself is read.
                doc.XmlResolver = Nothing

                doc.Load(filPath)
                ' The XPath is absolute from the document root. SelectSingleNode returns Nothing
                ' when the element is missing, and the first .Attributes access inside the With
                ' block then throws.
                Dim root As XmlNode = doc.SelectSingleNode("/Zenvitor/Comm")

                With root
                    ' Attributes(name) returns Nothing for an absent attribute, so .Value throws;
                    ' every line in this block treats its attribute as required. Trim drops
                    ' leading and trailing whitespace, so a value written as "  Options  " is
                    ' stored as "Options".
                    commRegionFullScreen = .Attributes("RegionFullScreen").Value.Trim()
                    commOptions = .Attributes("Options").Value.Trim()
                    commHelp = .Attributes("Help").Value.Trim()
                    commOnlineSupport = .Attributes("OnlineSupport").Value.Trim()
                    commUpdates = .Attributes("Updates").Value.Trim()
                    commAbout = .Attributes("About").Value.Trim()
                    commLanguage = .Attributes("Language").Value.Trim()
                    commTools = .Attributes("Tools").Value.Trim()
                    commSize = .Attributes("Size").Value.Trim()
                    commExit = .Attributes("Exit").Value.Trim()
                    commScreenshot = .Attributes("Screenshot").Value.Trim()
                    commReady = .Attributes("Ready").Value.Trim()
                    commWidth = .Attributes("Width").Value.Trim()
                    commHeight = .Attributes("Height").Value.Trim()
                    commShareOn = .Attributes("ShareOn").Value.Trim()
                    commHotkey = .Attributes("Hotkey").Value.Trim()
                    commOuputFolder = .Attributes("OuputFolder").Value.Trim()
                    commFileName = .Attributes("FileName").Value.Trim()
                    commFormat = .Attributes("Format").Value.Trim()
                    commSaveAs = .Attributes("SaveAs").Value.Trim()
                    commBrowseFolder = .Attributes("BrowseFolder").Value.Trim()
                    commPaused = .Attributes("Paused").Value.Trim()
                    commLoading = .Attributes("Loading").Value.Trim()
                    commDelay = .Attributes("Delay").Value.Trim()
                    commSeconds = .Attributes("Seconds").Value.Trim()
                    commCopiedToClipboard = .Attributes("CopiedToClipboard").Value.Trim()
                    commFileInformation = .Attributes("FileInformation").Value.Trim()
                    commRemoveConfirm = .Attributes("RemoveConfirm").Value.Trim()
                    commStopConfirm = .Attributes("StopConfirm").Value.Trim()
                    commLearnMore = .Attributes("LearnMore").Value.Trim()
                    commDontShowAgain = .Attributes("DontShowAgain").Value.Trim()
                    commFinished = .Attributes("Finished").Value.Trim()
                    commHotkeyRegisterError = .Attributes("HotkeyRegisterError").Value.Trim()

                    commOpenMainWindow = .Attributes("OpenMainWindow").Value.Trim()
                    commResetWarnings = .Attributes("ResetWarnings").Value.Trim()
                    commCloseActionTitle = .Attributes("CloseActionTitle").Value.Trim()
                    commCloseActionMinimizeToSystemTray = .Attributes("CloseActionMinimizeToSystemTray").Value.Trim()
                    commCloseActionExitProgram = .Attributes("CloseActionExitProgram").Value.Trim()
                    commIsStillRunning = .Attributes("IsStillRunning").Value.Trim()
                    commForum = .Attributes("Forum").Value.Trim()
                    commFaildSaveFile = .Attributes("FaildSaveFile").Value.Trim()
                    commFaildPrintImage = .Attributes("FaildPrintImage").Value.Trim()
                    commFaildCopyToClipboard = .Attributes("FaildCopyToClipboard").Value.Trim()
                    commFaildCaptureImage = .Attributes("FaildCaptureImage").Value.Trim()
                    commHotkeyChangeAsk = .Attributes("HotkeyChangeAsk").Value.Trim()
                    commCaptureImageTips = .Attributes("CaptureImageTips").Value.Trim()
                    commScreenshotCopiedTips = .Attributes("ScreenshotCopiedTips").Value.Trim()
                End With

                ' The same root variable is reused for each section; every section is looked up
                ' afresh from the document root.
                root = doc.SelectSingleNode("/Zenvitor/Button ")
                With root
                    btnConvert = .Attributes("Convert").Value.Trim()
                    btnClose = .Attributes("Close").Value.Trim()
                    btnOK = .Attributes("OK").Value.Trim()
                    btnCancel = .Attributes("Cancel").Value.Trim()
                    btnRegister = .Attributes("Register").Value.Trim()
                    btnOrderNow = .Attributes("OrderNow").Value.Trim()
                    btnPause = .Attributes("Pause").Value.Trim()
                    btnResume = .Attributes("Resume").Value.Trim()
                    btnCreate = .Attributes("Create").Value.Trim()
                    btnRemove = .Attributes("Remove").Value.Trim()
                    btnDelete = .Attributes("Delete").Value.Trim()
                    btnDeleteFromDisk = .Attributes("DeleteFromDisk").Value.Trim()
                    btnClear = .Attributes("Clear").Value.Trim()
                    btnAdd = .Attributes("Add").Value.Trim()
                    btnOpenFolder = .Attributes("OpenFolder").Value.Trim()
                    btnStop = .Attributes("Stop").Value.Trim()
                    btnStart = .Attributes("Start").Value.Trim()
                    btnShutdown = .Attributes("Shutdown").Value.Trim()
                    btnEdit = .Attributes("Edit").Value.Trim()
                    btnCopyToClipboard = .Attributes("CopyToClipboard").Value.Trim()
                    btnYes = .Attributes("Yes").Value.Trim()
                    btnNo = .Attributes("No").Value.Trim()
                    btnEvaluate = .Attributes("Evaluate").Value.Trim()
                    btnReset = .Attributes("Reset").Value.Trim()
                    btnRename = .Attributes("Rename").Value.Trim()
                    btnSelectAll = .Attributes("SelectAll").Value.Trim()
                    btnSettings = .Attributes("Settings").Value.Trim()
                    btnResetWarnings = .Attributes("ResetWarnings").Value.Trim()
                    btnViewLogs = .Attributes("ViewLogs").Value.Trim()
                    btnFeedback = .Attributes("Feedback").Value.Trim()
                    btnSave = .Attributes("Save").Value.Trim()
                    btnReCapture = .Attributes("ReCapture").Value.Trim()
                    btnSendEmail = .Attributes("SendEmail").Value.Trim()
                    btnUpload = .Attributes("Upload").Value.Trim()
                    btnPrint = .Attributes("Print").Value.Trim()
                    btnShare = .Attributes("Share").Value.Trim()
                    btnTakeScreenshot = .Attributes("TakeScreenshot").Value.Trim()
                    btnMinimizetray = .Attributes("Minimizetray").Value.Trim()
                End With

                ' Required schedule attributes come first. An absent one throws before any of the
                ' optional checks below are reached.
                root = doc.SelectSingleNode("/Zenvitor/Schedule")

                With root
                    scheduleScheduleTask = .Attributes("ScheduleTask").Value.Trim()
                    scheduleCreateScheduleTask = .Attributes("CreateScheduleTask").Value.Trim()
                    scheduleCreateTask = .Attributes("CreateTask").Value.Trim()
                    scheduleTaskName = .Attributes("TaskName").Value.Trim()
                    scheduleTrigger = .Attributes("Trigger").Value.Trim()
                    scheduleStartTime = .Attributes("StartTime").Value.Trim()
                    scheduleStopTime = .Attributes("StopTime").Value.Trim()

                    scheduleAction = .Attributes("Action").Value.Trim()

                    scheduleTaskList = .Attributes("TaskList").Value.Trim()
                    scheduleSelectRegion = .Attributes("SelectRegion").Value.Trim()
                    scheduleRecordFullScreen = .Attributes("RecordFullScreen").Value.Trim()
                    scheduleRecordCustomArea = .Attributes("RecordCustomArea").Value.Trim()
                    scheduleRecordOnlyAudio = .Attributes("RecordOnlyAudio").Value.Trim()
                    scheduleShutdown = .Attributes("Shutdown").Value.Trim()

                    scheduleEnterTaskName = .Attributes("EnterTaskName").Value.Trim()
                    scheduleDurationError = .Attributes("DurationError").Value.Trim()
                    scheduleStartTimeError = .Attributes("StartTimeError").Value.Trim()
                    scheduleStopTimeError = .Attributes("StopTimeError").Value.Trim()
                    scheduleNoScheduleTask = .Attributes("NoScheduleTask").Value.Trim()
                    scheduleClosestTaskCountdown = .Attributes("ClosestTaskCountdown").Value.Trim()


                    ' Optional attributes are tested for Nothing first, so a file without them
                    ' keeps the current value. After an earlier load, that value may still come
                    ' from the previous language rather than the English default.
                    If .Attributes("DailyTask") IsNot Nothing Then
                        scheduleTriggerDaily = .Attributes("DailyTask").Value.Trim()
                    End If

                    If .Attributes("Repeat") IsNot Nothing Then
                        scheduleRepeat = .Attributes("Repeat").Value.Trim()
                    End If

                    If .Attributes("RepeatStopManually") IsNot Nothing Then
                        scheduleRepeatStopManually = .Attributes("RepeatStopManually").Value.Trim()
                    End If
                    If .Attributes("RepeatStopAtCount") IsNot Nothing Then
                        scheduleRepeatStopAtCount = .Attributes("RepeatStopAtCount").Value.Trim()
                    End If
                    If .Attributes("WeeksOn") IsNot Nothing Then
                        scheduleWeeksOn = .Attributes("WeeksOn").Value.Trim()
                    End If

                    If .Attributes("Weeks") IsNot Nothing Then
                        scheduleWeeks = .Attributes("Weeks").Value.Trim()
                    End If

                    If .Attributes("AtTimeEveryDay") IsNot Nothing Then
                        scheduleAtTimeEveryDay = .Attributes("AtTimeEveryDay").Value.Trim()
                    End If
                End With

                ' The Options element holds child elements rather than attributes for its strings.
                root = doc.SelectSingleNode("/Zenvitor/Options")

                With root
                    ' .Item(name) returns the first child element with that name, or Nothing. A
                    ' missing General, Hotkey or Capture child therefore throws on the .Attributes
                    ' call.
                    optionsGeneralTitle = .Item("General").Attributes("Title").Value.Trim()
                    optionsGeneralAutoStart = .Item("General").Attributes("AutoStart").Value.Trim()
                    optionsGeneralConfirmQuit = .Item("General").Attributes("ConfirmQuit").Value.Trim()

                    optionsHotkeyTitle = .Item("Hotkey").Attributes("Title").Value.Trim()
                    optionsHotkeyScreenshot = .Item("Hotkey").Attributes("Screenshot").Value.Trim()

                    optionsCaptureTitle = .Item("Capture").Attributes("Title").Value.Trim()
                    optionsCaptureMouseCursor = .Item("Capture").Attributes("MouseCursor").Value.Trim()
                    optionsCaptureHide = .Item("Capture").Attributes("Hide").Value.Trim()
                    optionsCaptureDelay = .Item("Capture").Attributes("Delay").Value.Trim()
                    optionsCaptureConfirmBeforeUpload = .Item("Capture").Attributes("ConfirmBeforeUpload").Value.Trim()
                    optionsCaptureShowTips = .Item("Capture").Attributes("ShowTips").Value.Trim()
                End With

                ' Editor strings come from the PaintEdit element, not from an element named after
                ' the region.
                root = doc.SelectSingleNode("/Zenvitor/PaintEdit")

                With root
                    editorRectangle = .Attributes("Rectangle").Value.Trim()
                    editorEllipse = .Attributes("Ellipse").Value.Trim()
                    editorArrow = .Attributes("Arrow").Value.Trim()
                    editorPencil = .Attributes("Pencil").Value.Trim()
                    editorHighLight = .Attributes("HighLight").Value.Trim()
                    editorText = .Attributes("Text").Value.Trim()
                    editorUndo = .Attributes("Undo").Value.Trim()
                    editorZoomIn = .Attributes("ZoomIn").Value.Trim()
                    editorZoomOut = .Attributes("ZoomOut").Value.Trim()
                    editorLine = .Attributes("Line").Value.Trim()
                    editorCurveArrow = .Attributes("CurveArrow").Value.Trim()
                    editorBlur = .Attributes("Blur").Value.Trim()
                    editorBlurPixelate = .Attributes("BlurPixelate").Value.Trim()
                    editorBlurSmooth = .Attributes("BlurSmooth").Value.Trim()
                    editorHighLightRectangle = .Attributes("HighLightRectangle").Value.Trim()
                    ' The attribute is "HighLightPen", not "HighLightPencil", while the property
                    ' keeps the longer name.
                    editorHighLightPencil = .Attributes("HighLightPen").Value.Trim()
                    editorLineThin = .Attributes("Thin").Value.Trim()
                    editorLineMedium = .Attributes("Medium").Value.Trim()
                    editorLineThick = .Attributes("Thick").Value.Trim()
                End With

                ' All Register attributes are required, including the five numbered Benefits
                ' entries.
                root = doc.SelectSingleNode("/Zenvitor/Register")

                With root
                    regTrialVersion = .Attributes("TrialVersion").Value.Trim()
                    regTips = .Attributes("Tips").Value.Trim()
                    regNote = .Attributes("Note").Value.Trim()
                    regEmailAddress = .Attributes("EmailAddress").Value.Trim()
                    regLicenseCode = .Attributes("LicenseCode").Value.Trim()
                    regThankYou = .Attributes("ThankYou").Value.Trim()
                    regRegistredFor = .Attributes("RegistredFor").Value.Trim()
                    regInvalidLicense = .Attributes("InvalidLicense").Value.Trim()
                    regInvalidEmail = .Attributes("InvalidEmail").Value.Trim()
                    regChangeLicense = .Attributes("ChangeLicense").Value.Trim()

                    regTechnicalSupport = .Attributes("TechnicalSupport").Value.Trim()
                    regTrialVersionReminder = .Attributes("TrialVersionReminder").Value.Trim()
                    regTrialVersionLimitation = .Attributes("TrialVersionLimitation").Value.Trim()
                    regTrialVersionLimitation1 = .Attributes("TrialVersionLimitation1").Value.Trim()
                    regTrialVersionLimitation2 = .Attributes("TrialVersionLimitation2").Value.Trim()
                    regTrialVersionLimitation3 = .Attributes("TrialVersionLimitation3").Value.Trim()
                    ' From here the attribute names drop the "RegistredVersion" part, so Benefits
                    ' feeds regRegistredVersionBenefits.
                    regRegistredVersionBenefits = .Attributes("Benefits").Value.Trim()
                    regRegistredVersionBenefits1 = .Attributes("Benefits1").Value.Trim()
                    regRegistredVersionBenefits2 = .Attributes("Benefits2").Value.Trim()
                    regRegistredVersionBenefits3 = .Attributes("Benefits3").Value.Trim()
                    regRegistredVersionBenefits4 = .Attributes("Benefits4").Value.Trim()
                    regRegistredVersionBenefits5 = .Attributes("Benefits5").Value.Trim()
                End With

                ' The Updates element supplies a single required attribute.
                root = doc.SelectSingleNode("/Zenvitor/Updates")

                With root
                    updateLatestVersion = .Attributes("LatestVersion").Value.Trim()
                End With

                ' The Upload element supplies the texts for naming and password-protecting an
                ' uploaded image.
                root = doc.SelectSingleNode("/Zenvitor/Upload")

                With root
                    uploadTitle = .Attributes("Title").Value.Trim()
                    uploadSecurityTips = .Attributes("SecurityTips").Value.Trim()
                    uploadTitleTips = .Attributes("TitleTips").Value.Trim()
                    ' The attribute name has the usual spelling, unlike the property it fills.
                    uploadPassswordTips = .Attributes("PasswordTips").Value.Trim()
                    uploadOptional = .Attributes("Optional").Value.Trim()
                    uploadOptionalTitle = .Attributes("OptionalTitle").Value.Trim()
                    uploadOptionalPassword = .Attributes("OptionalPassword").Value.Trim()
                    uploadUploading = .Attributes("Uploading").Value.Trim()
                End With


                ' Last section loaded. Reaching the end of this block means every required
                ' attribute in the file was present.
                root = doc.SelectSingleNode("/Zenvitor/ScreenshotMode")
                With root
                    ' The attribute is spelled "Qucik", like the property, whereas the tips
                    ' attribute just below is spelled "QuickTips".
                    ScreenshotModeQucik = .Attributes("Qucik").Value.Trim()
                    ScreenshotModeQuickTips = .Attributes("QuickTips").Value.Trim()

                    ScreenshotModeAdvanced = .Attributes("Advanced").Value.Trim()
                    ScreenshotModeAdvancedTips = .Attributes("AdvancedTips").Value.Trim()
                End With


            End If

            ' Reached after a successful load and also when the file does not exist. It is skipped
            ' when any step above throws, because control jumps straight to Catch.
            RaiseEvent OnLanguageChanged()

        Catch ex As Exception
            ' The full exception text, stack trace included, is shown in a modal critical message
            ' box. The method then returns normally without rethrowing, so callers receive no
            ' exception.
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "Error")
        End Try

    End Sub
#End Region

End Class

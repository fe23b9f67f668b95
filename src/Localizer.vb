''' <summary>
''' Puts localized captions on MainForm and LoginForm by looking up numeric string keys in the
''' parsed Localization data through StringParser.getConfigValueByKey. It also builds the label
''' prefixes that are kept in GlobalVariable for later use. The window titles and program label come
''' from program_name and program_main_name, so those fields must be set before startLocalization
''' runs. The other functions convert between two-letter language codes and language names.
''' </summary>
Module Localizer

    Public Sub startLocalization()

        MainForm.Text = GlobalVariable.program_name
        MainForm.lblProgramName.Text = GlobalVariable.program_main_name

        MainForm.lblUploadAllowed.Text = StringParser.getConfigValueByKey(GlobalVariable.Localization.getParsedByKeyValue, "35")
        MainForm.cmdClose.Text = StringParser.getConfigValueByKey(GlobalVariable.Localization.getParsedByKeyValue, "0")
        MainForm.cmdUpdate.Text = StringParser.getConfigValueByKey(GlobalVariable.Localization.getParsedByKeyValue, "1")
        MainForm.cmdProgramStart.Text = StringParser.getConfigValueByKey(GlobalVariable.Localization.getParsedByKeyValue, "2")
        ' The ": " suffix is added here so that callers can put a value straight after the prefix.
        GlobalVariable.task_name = StringParser.getConfigValueByKey(GlobalVariable.Localization.getParsedByKeyValue, "24") & ": "
        GlobalVariable.need_update_name = StringParser.getConfigValueByKey(GlobalVariable.Localization.getParsedByKeyValue, "30") & ": "
        GlobalVariable.time_remain_name = StringParser.getConfigValueByKey(GlobalVariable.Localization.getParsedByKeyValue, "36") & ": "

        LoginForm.Text = StringParser.getConfigValueByKey(GlobalVariable.Localization.getParsedByKeyValue, "42") & " • " & GlobalVariable.program_name
        LoginForm.lblUsername.Text = StringParser.getConfigValueByKey(GlobalVariable.Localization.getParsedByKeyValue, "38")
        LoginForm.lblPassword.Text = StringParser.getConfigValueByKey(GlobalVariable.Localization.getParsedByKeyValue, "39")
        LoginForm.cmdOK.Text = StringParser.getConfigValueByKey(GlobalVariable.Localization.getParsedByKeyValue, "40")
        LoginForm.cmdCancel.Text = StringParser.getConfigValueByKey(GlobalVariable.Localization.getParsedByKeyValue, "41")

    End Sub

    'Gibt den passenden Sprachnamen zurück
    Public Function getLangFileByShortName(ByVal shortName As String) As String

        ' Lower-casing first lets "DE", "De" and "de" all match the same case.
        shortName = LCase(shortName)

        Select Case shortName
            Case "de" : Return "german"
            Case "en" : Return "english"
            Case "it" : Return "italian"
            ' If the two-letter codes don't match, full language names are tried. Any value not
            ' listed in either Select returns "english".
            Case Else
                Select Case shortName
                    Case "deutsch" : Return "german"
                    Case "french" : Return "french"
                    Case "italian" : Return "italian"
                    Case "russian" : Return "russian"
                    Case Else : Return "english"
                End Select
        End Select

    End Function

    'Gibt die Kurzform zurück
    Public Function getShortLangByName(ByVal lang As String) As String
        ' Keeps the first two characters in lower case, so "English" becomes "en". A string
        ' shorter than two characters is returned whole, in lower case.
        Return Left(lang, 2).ToLower
    End Function

    'Prüft die Kurzform auf Sprachabhängigkeiten für Userabfragen
    Public Function checkNewLangForMsg(ByVal newLang As String) As Boolean
        ' These are the same three codes that getLangFileByShortName maps directly, but written
        ' here in upper case.
        If newLang = "DE" Or newLang = "EN" Or newLang = "IT" Then
            Return True
        Else
            Return False
        End If
    End Function

End Module

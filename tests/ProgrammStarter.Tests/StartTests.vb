''' <summary>
''' Runs the start sequence step by step on a freshly written encrypted config.ini and checks the
''' options, language and skin it yields; it also pins down the key=value parser and the
''' language-name lookup. The steps depend on each other's order: the decoded config gives
''' program_options, that main.ini's key named by programlocationkey picks the .lng file, and skin
''' names the style folder.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub EncryptedConfigIsReadBackAndPicksLanguageAndSkinAsTheLoadDoes()
        Dim folder As String = NewProgramFolder()
        WriteFile(Path.Combine(folder, "main.ini"), "[PROGRAM]" & vbCrLf & "lang=DE")
        WriteFile(Path.Combine(folder, "updater_i18n", "german.lng"), "0=&Beenden")
        ' "1;2;3" is expected to become Color.FromArgb(1, 2, 3) for lblItems, and lblitemsbold=1
        ' is expected to make its font bold.
        WriteFile(Path.Combine(folder, "updater_skins", "blue", "style.ini"), "[STYLE]" & vbCrLf & "lblitemscolor=1;2;3" & vbCrLf & "lblitemsbold=1")
        Dim plain As String = "[MAIN]" & vbCrLf & "location=english" & vbCrLf & "skin=blue" & vbCrLf & "systemtimer=5000" & vbCrLf &
                              "programoptions=" & Path.Combine(folder, "main.ini") & vbCrLf & "programlocationkey=lang" & vbCrLf &
                              "uploaddirs=saves;profile" & vbCrLf & "automaticupdate=1"
        WriteFile(Path.Combine(folder, "updater_options", "config.ini"), Cryptography.getEncodeString(plain, config_encrypt_pw))

        ' MainForm_Load's steps, in its order
        Main_Config.setFilePath = base_path & "\updater_options\config.ini"
        Main_Config.readData()
        Assert.Equal(0, InStr(Main_Config.getOutputData, "[MAIN]"))
        ' Decoding replaces the read data in place, so the split below sees plain key=value lines.
        Main_Config.setOutputData = getDecodeString(Main_Config.getOutputData, config_encrypt_pw)
        Main_Config.setParsedByKeyValue = splitStringByKeyValue(Main_Config.getOutputData, vbCrLf)
        loadAllOptions()
        Program_Main_Config.setFilePath = program_options
        Program_Main_Config.readData()
        Program_Main_Config.setParsedByKeyValue = splitStringByKeyValue(Program_Main_Config.getOutputData, vbCrLf)
        ' main.ini says lang=DE, which maps to german, so german.lng is loaded and cmdClose shows
        ' "&Beenden"; lang_program, taken from location=english, stays english.
        lang_mainprogram = getConfigValueByKey(Program_Main_Config.getParsedByKeyValue, program_location_key)
        Localization.setFilePath = base_path & "\updater_i18n\" & getLangFileByShortName(lang_mainprogram) & ".lng"
        Localization.readData()
        Localization.setParsedByKeyValue = splitStringByKeyValue(Localization.getOutputData, vbCrLf)
        startLocalization()
        Skinization.setFilePath = base_path & "\updater_skins\" & skin & "\style.ini"
        Skinization.readData()
        Skinization.setParsedByKeyValue = splitStringByKeyValue(Skinization.getOutputData, vbCrLf)
        startSkinization()

        Assert.Equal("english", getLangFileByShortName(lang_program))
        Assert.Equal(5000, systemtimer)
        Assert.Equal({"saves", "profile"}, upload_dirs)
        Assert.True(automatic_update)
        Assert.Equal("&Beenden", MainWindow.cmdClose.Text)
        Assert.Equal(Drawing.Color.FromArgb(1, 2, 3), MainWindow.lblItems.ForeColor)
        Assert.True(MainWindow.lblItems.Font.Bold)
    End Sub

    <Fact>
    Public Sub KeyValueSplitSkipsHeadersCommentsAndLinesWithoutEquals()
        ' By the asserts: headers, lines starting with ', blank lines and lines without = are
        ' skipped, the first of a repeated key wins (skin gives "new", not "later"), text after a
        ' second = is dropped ("a=b" gives "a"), and an apostrophe inside a value is kept.
        Dim parsed As Array = splitStringByKeyValue("[MAIN]" & vbCrLf & "'skin=old" & vbCrLf & "no value" & vbCrLf & vbCrLf &
                                                     "skin=new" & vbCrLf & "name=it's" & vbCrLf & "pair=a=b" & vbCrLf & "skin=later", vbCrLf)

        Assert.Equal("new", getConfigValueByKey(parsed, "skin"))
        Assert.Equal("it's", getConfigValueByKey(parsed, "name"))
        Assert.Equal("a", getConfigValueByKey(parsed, "pair"))
        Assert.Null(getConfigValueByKey(parsed, "'skin"))
        Assert.Null(getConfigValueByKey(parsed, "missing"))
        ' Empty input is expected to give Nothing, not an empty array.
        Assert.Null(splitStringByKeyValue("", vbCrLf))
    End Sub

    <Fact>
    Public Sub LanguageNamesFallBackToEnglish()
        ' Both a short code and a full name ("DE", "Deutsch") map to german, while unknown names
        ' and Nothing fall back to english.
        Assert.Equal("german", getLangFileByShortName("DE"))
        Assert.Equal("german", getLangFileByShortName("Deutsch"))
        Assert.Equal("italian", getLangFileByShortName("it"))
        Assert.Equal("english", getLangFileByShortName("klingon"))
        Assert.Equal("english", getLangFileByShortName(Nothing))
    End Sub

End Class

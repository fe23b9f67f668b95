''' <summary>
''' Copies the program settings out of Main_Config's parsed key/value data into the shared fields in
''' GlobalVariable, one StringParser.getConfigValueByKey lookup per key. Text values are stored as
''' they are, while "systemtimer" is converted to an integer and the automatic and private entry
''' switches go through DataConverter.getBooleanFromString. The two upload lists are split on
''' semicolons into arrays. Main_Config has to be filled before this runs.
''' Localizer.startLocalization shows program_main_name, which is set here, so this should run
''' before it.
''' </summary>
Module OptionsHandles

    Public Sub loadAllOptions()

        Dim uploadDirs As String = Nothing
        Dim uploadFiles As String = Nothing

        'Read Values from MainConfig
        GlobalVariable.lang_program = StringParser.getConfigValueByKey(GlobalVariable.Main_Config.getParsedByKeyValue, "location")
        ' The main program's language starts as a copy of the program language from the "location"
        ' key.
        GlobalVariable.lang_mainprogram = GlobalVariable.lang_program 'Mainprogramlanguage aus Programm übernehmen 
        GlobalVariable.skin = StringParser.getConfigValueByKey(GlobalVariable.Main_Config.getParsedByKeyValue, "skin")
        ' Convert.ToInt32 returns 0 for a missing (Nothing) value and throws on text that is not
        ' numeric, and this Sub does not catch that exception.
        GlobalVariable.systemtimer = Convert.ToInt32(StringParser.getConfigValueByKey(GlobalVariable.Main_Config.getParsedByKeyValue, "systemtimer"))

        GlobalVariable.update_temp_path = StringParser.getConfigValueByKey(GlobalVariable.Main_Config.getParsedByKeyValue, "updatetemp")
        GlobalVariable.program_base_exe = StringParser.getConfigValueByKey(GlobalVariable.Main_Config.getParsedByKeyValue, "programexe")
        GlobalVariable.program_options = StringParser.getConfigValueByKey(GlobalVariable.Main_Config.getParsedByKeyValue, "programoptions")
        GlobalVariable.program_location_key = StringParser.getConfigValueByKey(GlobalVariable.Main_Config.getParsedByKeyValue, "programlocationkey")
        GlobalVariable.program_main_name = StringParser.getConfigValueByKey(GlobalVariable.Main_Config.getParsedByKeyValue, "programname")

        GlobalVariable.ftp_adress = StringParser.getConfigValueByKey(GlobalVariable.Main_Config.getParsedByKeyValue, "ftpadress")
        GlobalVariable.ftp_user = StringParser.getConfigValueByKey(GlobalVariable.Main_Config.getParsedByKeyValue, "ftpuser")
        GlobalVariable.ftp_password = StringParser.getConfigValueByKey(GlobalVariable.Main_Config.getParsedByKeyValue, "ftppassword")

        uploadDirs = StringParser.getConfigValueByKey(GlobalVariable.Main_Config.getParsedByKeyValue, "uploaddirs")
        ' "docs;logs" becomes {"docs", "logs"}, and a trailing semicolon would add an empty last
        ' element. When the key is empty or missing, upload_dirs keeps whatever value it had
        ' before.
        If Not uploadDirs = Nothing Then GlobalVariable.upload_dirs = Split(Trim(uploadDirs), ";")
        uploadFiles = StringParser.getConfigValueByKey(GlobalVariable.Main_Config.getParsedByKeyValue, "uploadfiles")
        ' The "uploadfiles" key fills upload_filestype, not upload_files, using the same semicolon
        ' split and the same rule of keeping the old value when empty.
        If Not uploadFiles = Nothing Then GlobalVariable.upload_filestype = Split(Trim(uploadFiles), ";")

        GlobalVariable.automatic_update = DataConverter.getBooleanFromString(StringParser.getConfigValueByKey(GlobalVariable.Main_Config.getParsedByKeyValue, "automaticupdate"))
        GlobalVariable.automatic_upload = DataConverter.getBooleanFromString(StringParser.getConfigValueByKey(GlobalVariable.Main_Config.getParsedByKeyValue, "automaticupload"))
        GlobalVariable.automatic_programmstart = DataConverter.getBooleanFromString(StringParser.getConfigValueByKey(GlobalVariable.Main_Config.getParsedByKeyValue, "automaticprogrammstart"))


        ' These four settings control the private entry used with the Private_Entry data and
        ' LoginForm. The user name and password are copied as stored in the configuration.
        GlobalVariable.privateentryuse = DataConverter.getBooleanFromString(StringParser.getConfigValueByKey(GlobalVariable.Main_Config.getParsedByKeyValue, "privateentryuse"))
        GlobalVariable.privateentrymarker = StringParser.getConfigValueByKey(GlobalVariable.Main_Config.getParsedByKeyValue, "privateentrymarker")
        GlobalVariable.privateentryuser = StringParser.getConfigValueByKey(GlobalVariable.Main_Config.getParsedByKeyValue, "privateentryuser")
        GlobalVariable.privateentrypassword = StringParser.getConfigValueByKey(GlobalVariable.Main_Config.getParsedByKeyValue, "privateentrypassword")

    End Sub

End Module

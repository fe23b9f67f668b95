Module OptionsHandles

    Public Sub loadAllOptions()

        Dim uploadDirs As String = Nothing
        Dim uploadFiles As String = Nothing

        'Read Values from MainConfig
        GlobalVariable.lang_program = StringParser.getConfigValueByKey(GlobalVariable.Main_Config.getParserdByKeyValue, "location")
        GlobalVariable.lang_mainprogram = GlobalVariable.lang_program 'Mainprogramlanguage aus Programm übernehmen 
        GlobalVariable.skin = StringParser.getConfigValueByKey(GlobalVariable.Main_Config.getParserdByKeyValue, "skin")
        GlobalVariable.systemtimer = Convert.ToInt32(StringParser.getConfigValueByKey(GlobalVariable.Main_Config.getParserdByKeyValue, "systemtimer"))

        GlobalVariable.update_temp_path = StringParser.getConfigValueByKey(GlobalVariable.Main_Config.getParserdByKeyValue, "updatetemp")
        GlobalVariable.program_base_exe = StringParser.getConfigValueByKey(GlobalVariable.Main_Config.getParserdByKeyValue, "programexe")
        GlobalVariable.program_options = StringParser.getConfigValueByKey(GlobalVariable.Main_Config.getParserdByKeyValue, "programoptions")
        GlobalVariable.program_location_key = StringParser.getConfigValueByKey(GlobalVariable.Main_Config.getParserdByKeyValue, "programlocationkey")
        GlobalVariable.program_main_name = StringParser.getConfigValueByKey(GlobalVariable.Main_Config.getParserdByKeyValue, "programname")

        GlobalVariable.ftp_adress = StringParser.getConfigValueByKey(GlobalVariable.Main_Config.getParserdByKeyValue, "ftpadress")
        GlobalVariable.ftp_user = StringParser.getConfigValueByKey(GlobalVariable.Main_Config.getParserdByKeyValue, "ftpuser")
        GlobalVariable.ftp_password = StringParser.getConfigValueByKey(GlobalVariable.Main_Config.getParserdByKeyValue, "ftppassword")

        uploadDirs = StringParser.getConfigValueByKey(GlobalVariable.Main_Config.getParserdByKeyValue, "uploaddirs")
        If Not uploadDirs = Nothing Then GlobalVariable.upload_dirs = Split(Trim(uploadDirs), ";")
        uploadFiles = StringParser.getConfigValueByKey(GlobalVariable.Main_Config.getParserdByKeyValue, "uploadfiles")
        If Not uploadFiles = Nothing Then GlobalVariable.upload_filestype = Split(Trim(uploadFiles), ";")

        GlobalVariable.automatic_update = DataConverter.getBooleanFromString(StringParser.getConfigValueByKey(GlobalVariable.Main_Config.getParserdByKeyValue, "automaticupdate"))
        GlobalVariable.automatic_upload = DataConverter.getBooleanFromString(StringParser.getConfigValueByKey(GlobalVariable.Main_Config.getParserdByKeyValue, "automaticupload"))
        GlobalVariable.automatic_programmstart = DataConverter.getBooleanFromString(StringParser.getConfigValueByKey(GlobalVariable.Main_Config.getParserdByKeyValue, "automaticprogrammstart"))


        GlobalVariable.privateentryuse = DataConverter.getBooleanFromString(StringParser.getConfigValueByKey(GlobalVariable.Main_Config.getParserdByKeyValue, "privateentryuse"))
        GlobalVariable.privateentrymarker = StringParser.getConfigValueByKey(GlobalVariable.Main_Config.getParserdByKeyValue, "privateentrymarker")
        GlobalVariable.privateentryuser = StringParser.getConfigValueByKey(GlobalVariable.Main_Config.getParserdByKeyValue, "privateentryuser")
        GlobalVariable.privateentrypassword = StringParser.getConfigValueByKey(GlobalVariable.Main_Config.getParserdByKeyValue, "privateentrypassword")

    End Sub

End Module

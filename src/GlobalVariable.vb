''' <summary>
''' Holds the program-wide state that the other modules read and write directly instead of passing
''' it as parameters. The DataIO instances hold parsed configuration, localization and skin data.
''' OptionsHandles.loadAllOptions copies values from Main_Config into the option fields, such as
''' languages, paths, FTP access, upload lists and automatic switches. Localizer.startLocalization
''' reads Localization and program_main_name and writes the label prefixes task_name,
''' need_update_name and time_remain_name. The counters and flags are shared progress and status
''' values, and they start at their type defaults until some code sets them.
''' </summary>
Module GlobalVariable

#Region "Instance Variablen"
    'allgemeine Konfigurationsdateien
    Public Main_Config As New DataIO
    Public Program_Main_Config As New DataIO
    Public Localization As New DataIO
    Public Skinization As New DataIO
    Public ProgramLog As New LogFile
    Public Private_Entry As New DataIO

    'Updates
    Public Update_List As UpdateProtocol()

    'FTP
    Public FTP_Protocol_List As FTP
    Public FTP_File_List As FTP

    'Misc
    Public StartTime As New DateTime
#End Region

#Region "Configurations Variablen"
    Public program_name As String
    Public base_path As String
    Public run_update_flag As Boolean
    Public update_completed_flag As Boolean
    Public item_counter_max As Integer
    Public item_counter As Integer
    Public update_items_counter_max As Integer
    Public update_items_counter As Integer
    Public protocol_updates_counter As Integer
    Public protocol_uploads_counter As Integer
    Public protocol_insert_counter As Integer
    Public need_update_counter As Integer
    Public task_name As String
    Public need_update_name As String
    Public time_remain_name As String
    Public error_flag As Boolean
    Public current_systemtimer As Integer

    Public update_allowed_flag As Boolean
    Public upload_allowed_flag As Boolean
    Public upload_dirs As String()
    Public upload_filestype As String()
    Public upload_files As String()

    'Update Options
    Public lang_program As String
    Public lang_mainprogram As String
    Public skin As String
    Public systemtimer As Integer

    Public update_temp_path As String
    Public program_base_exe As String
    Public program_options As String
    Public program_location_key As String
    Public program_main_name As String

    Public ftp_adress As String
    Public ftp_user As String
    Public ftp_password As String

#End Region

#Region "Program Variablen"
    Public log_file_save As Boolean = False
    Public crypt_config As Boolean = True

    Public config_encrypt_pw As String = "CONFIG_PASSWORD_PLACEHOLDER"
    Public db_encrypt_pw As String = "DB_PASSWORD_PLACEHOLDER"

    Public automatic_update As Boolean
    Public automatic_upload As Boolean
    Public automatic_programmstart As Boolean

    Public privateentryuse As Boolean
    Public privateentrymarker As String
    Public privateentryuser As String
    Public privateentrypassword As String

#End Region

End Module

' Runs an updater window from startup to exit. On load it reads config.ini, a language file, the
' skin's style.ini and, when enabled, db.ini in a fixed order, and ends the process if any
' required file is missing. It then resets the shared flags and counters and may arm a one-second
' countdown timer. When the countdown ends, the timer either runs cmdUpdate_Click or launches the
' main program through cmdProgramStart_Click, depending on the automatic_* options and
' update_completed_flag. run_update_flag makes closing and program start ask for confirmation
' while an update is running.
Imports System.ComponentModel
Imports System.IO

Public Class MainForm
    ''' <summary>
    ''' Prefixed to every log message code in this form, so the code "01" is written as "101".
    ''' </summary>
    Private error_area As Short = 1

    ''' <summary>
    ''' All startup work runs in this one Try. Any exception is shown and logged, and the program
    ''' ends like on the other startup errors.
    ''' </summary>
    Private Sub MainForm_Load() Handles Me.Load
        Try
            ' A second instance quits at once, before any file is read or anything is logged.
            If App_PrevInstance() = True Then
                End
            End If

            ' The minor version is padded to two digits, so version 2.5 shows as "2.05".
            program_name = String.Format("Updater by Elmeren (Ver. {0}.{1:00})", My.Application.Info.Version.Major, My.Application.Info.Version.Minor)
            base_path = Application.StartupPath
            ProgramLog.addMessage(error_area & "01 - Starte Programm, Initialisierung.")

            Main_Config.setFilePath = base_path & "\updater_options\config.ini"
            Main_Config.readData()
            ' In VB, comparing a string with = Nothing is also True for an empty string, so an
            ' empty config.ini ends the program just like a missing one.
            If Main_Config.getOutputData = Nothing Then
                MsgBox("Error: " & vbCrLf & vbCrLf & _
                       "  • Missing options file (" & base_path & "\updater_options\config.ini) by start of application.", _
                       MsgBoxStyle.Critical, program_name)
                ProgramLog.addMessage(error_area & "02 - FEHLER! config.ini fehlt!")
                End
            End If
            ' Plain content contains the "[MAIN]" marker. Without it, the text is treated as
            ' encoded and decoded in place with config_encrypt_pw before parsing. With plain
            ' content and crypt_config set, an encoded copy named config_crypt.ini is written, but
            ' this run still uses the plain text.
            If InStr(Main_Config.getOutputData, "[MAIN]") = 0 Then
                Main_Config.setOutputData = getDecodeString(Main_Config.getOutputData, config_encrypt_pw)
            Else
                If crypt_config Then
                    Dim temp_config_file As New DataIO()

                    temp_config_file.setFilePath = Replace(Main_Config.getFilePath, ".ini", "_crypt.ini")
                    temp_config_file.setOutputData = getEncodeString(Main_Config.getOutputData, config_encrypt_pw)
                    temp_config_file.writeData()
                End If
            End If
            ' Both parsed forms are built from the final decoded text before loadAllOptions runs:
            ' a line array and the key/value form that getConfigValueByKey reads.
            Main_Config.setParsedData = Split(Main_Config.getOutputData, vbCrLf)
            Main_Config.setParsedByKeyValue = splitStringByKeyValue(Main_Config.getOutputData, vbCrLf)

            ' Optionen laden
            loadAllOptions()

            ' The main program name from the options, if set, is appended to the title used by
            ' every later message box.
            If Not program_main_name = Nothing Then program_name = program_name & " • " & program_main_name

            ' The value stored under program_location_key in this file becomes lang_mainprogram.
            ' If the file is empty or unreadable, that language is cleared and the updater's own
            ' lang_program is used below.
            Program_Main_Config.setFilePath = program_options
            Program_Main_Config.readData()

            If Program_Main_Config.getOutputData = Nothing Then
                lang_mainprogram = Nothing
            Else
                Program_Main_Config.setParsedData = Split(Program_Main_Config.getOutputData, vbCrLf)
                Program_Main_Config.setParsedByKeyValue = splitStringByKeyValue(Program_Main_Config.getOutputData, vbCrLf)
                lang_mainprogram = getConfigValueByKey(Program_Main_Config.getParsedByKeyValue, program_location_key)
            End If

            ' Sprache setzten
            Dim file_name As String

            ' Language fallback: the main program's language file is tried first. If it was not
            ' tried or read nothing, the file for lang_program is read instead. Startup ends only
            ' when that second file is also empty.
            If Not lang_mainprogram = Nothing Then
                file_name = getLangFileByShortName(lang_mainprogram)
                Localization.setFilePath = base_path & "\updater_i18n\" & file_name & ".lng"
                Localization.readData()
            End If
            If Localization.getOutputData = Nothing Then
                file_name = getLangFileByShortName(lang_program)
                Localization.setFilePath = base_path & "\updater_i18n\" & file_name & ".lng"
                Localization.readData()

                If Localization.getOutputData = Nothing Then
                    MsgBox("Error: " & vbCrLf & vbCrLf & _
                           "  • Missing localization file (" & base_path & "\updater_i18n\" & file_name & ".lng) by start of application.", _
                           MsgBoxStyle.Critical, program_name)
                    ProgramLog.addMessage(error_area & "03 - FEHLER! Lokalisationsdatei '" & file_name & "' fehlt!")
                    End
                End If
            End If
            Localization.setParsedData = Split(Localization.getOutputData, vbCrLf)
            Localization.setParsedByKeyValue = splitStringByKeyValue(Localization.getOutputData, vbCrLf)

            ' Runs only after the localization text has been parsed, so it can look up keys in it.
            startLocalization()

            ' The folder named in skin selects which style.ini is loaded. Unlike the language,
            ' there is no fallback, so a missing file ends startup.
            Skinization.setFilePath = base_path & "\updater_skins\" & skin & "\style.ini"
            Skinization.readData()
            If Skinization.getOutputData = Nothing Then
                MsgBox("Error: " & vbCrLf & vbCrLf & _
                       "  • Missing style.ini file (" & base_path & "\updater_skins\" & skin & "\style.ini) by start of application.", _
                       MsgBoxStyle.Critical, program_name)
                ProgramLog.addMessage(error_area & "04 - FEHLER! Skindatei 'style.ini' fehlt!")
                End
            End If
            Skinization.setParsedData = Split(Skinization.getOutputData, vbCrLf)
            Skinization.setParsedByKeyValue = splitStringByKeyValue(Skinization.getOutputData, vbCrLf)

            startSkinization()

            ' The user database is read only when privateentryuse is set. It follows the same
            ' plain-or-encoded rule as config.ini, with "[USERS]" as the marker and db_encrypt_pw
            ' as the key.
            If privateentryuse Then
                Private_Entry.setFilePath = base_path & "\updater_options\db.ini"
                Private_Entry.readData()
                If Private_Entry.getOutputData = Nothing Then
                    MsgBox("Error: " & vbCrLf & vbCrLf & _
                           "  • Missing database file (" & base_path & "\updater_options\db.ini) by start of application.", _
                           MsgBoxStyle.Critical, program_name)
                    ProgramLog.addMessage(error_area & "05 - FEHLER! db.ini fehlt!")
                    End
                End If
                If InStr(Private_Entry.getOutputData, "[USERS]") = 0 Then
                    Private_Entry.setOutputData = getDecodeString(Private_Entry.getOutputData, db_encrypt_pw)
                Else
                    If crypt_config Then
                        Dim db_data_file As New DataIO()

                        db_data_file.setFilePath = Replace(Private_Entry.getFilePath, ".ini", "_crypt.ini")
                        db_data_file.setOutputData = getEncodeString(Private_Entry.getOutputData, db_encrypt_pw)
                        db_data_file.writeData()
                    End If
                End If
                Private_Entry.setParsedData = Split(Private_Entry.getOutputData, vbCrLf)
                Private_Entry.setParsedByKeyValue = splitStringByKeyValue(Private_Entry.getOutputData, vbCrLf)

            End If

            ' Puts every shared flag and counter into an idle state so the timer and buttons start
            ' clean. The countdown restarts from systemtimer, in milliseconds.
            run_update_flag = False
            update_completed_flag = False
            error_flag = False
            update_allowed_flag = False
            upload_allowed_flag = False
            pbStatusLine.Value = 0
            pbStatusAll.Value = 0
            item_counter_max = 0
            item_counter = 0
            update_items_counter_max = 0
            update_items_counter = 0
            protocol_insert_counter = 0
            protocol_updates_counter = 0
            protocol_uploads_counter = 0
            need_update_counter = 0
            current_systemtimer = systemtimer

            lblStatusValue.Text = ""
            lblProcessName.Text = ""
            lblItems.Text = ""
            lblItemsCounter.Text = ""
            lblNeedUpdate.Text = ""
            lblTimeRemain.Text = ""
            pbNotUpload.Visible = False
            timerControler.Enabled = False
            timerControler.Interval = 1000
            ' timerControler_Tick has no Handles clause, so it is attached here. The timer stays
            ' disabled until the checks below decide to start it.
            AddHandler timerControler.Tick, AddressOf timerControler_Tick
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.Focus()

            If privateentryuse Then
                Dim privateusername As String = getConfigValueByKey(Private_Entry.getParsedByKeyValue, privateentryuser)

                ' The login form is shown when db.ini has no value for privateentryuser, or when
                ' that value differs from privateentrypassword ignoring case (stored "Abc" matches
                ' "abc"). In that case the countdown is not started here.
                If Not LCase(privateusername) = LCase(privateentrypassword) Or privateusername = Nothing Then
                    LoginForm.Show()
                    LoginForm.Focus()
                    LoginForm.TopMost = True
                Else
                    ' The countdown starts only if at least one automatic option is set; otherwise
                    ' the window waits for a button.
                    If automatic_programmstart Or automatic_update Or automatic_upload Then
                        timerControler.Enabled = True
                    End If
                End If
            Else
                If automatic_programmstart Or automatic_update Or automatic_upload Then
                    timerControler.Enabled = True
                End If
            End If
            ProgramLog.addMessage(error_area & "06 - Starte Programm - Start war erfolgreich.")
        Catch ex As Exception
            ' Startup errors not caught by the checks above are shown, logged and written to the
            ' log file at once, whatever log_file_save says.
            MsgBox("Error: " & vbCrLf & vbCrLf & "  • " & ex.Message, MsgBoxStyle.Critical, program_name)
            ProgramLog.addMessage(error_area & "20 - FEHLER! Globaler Fehler beim Start! " & ex.Message)
            ProgramLog.writeLogFile()
            End
        End Try
    End Sub

    Private Sub timerControler_Tick()
        ' Each tick removes one second from the countdown. With systemtimer at 10000, the first
        ' tick shows 9 in the label.
        current_systemtimer = current_systemtimer - 1000
        ' Chooses which countdown runs. Example: with automatic_update and automatic_programmstart
        ' both set, the first countdown runs the update. A successful update sets
        ' update_completed_flag and re-enables the timer with a fresh countdown, so the next
        ' countdown launches the program.
        If (update_completed_flag Or (Not automatic_upload And Not automatic_update)) And automatic_programmstart Then
            lblItems.Text = String.Format(getConfigValueByKey(Localization.getParsedByKeyValue, "27"), (current_systemtimer / 1000))
            If current_systemtimer <= 0 Then
                run_update_flag = False
                ' run_update_flag is cleared first so cmdProgramStart_Click does not ask the
                ' running-update question.
                cmdProgramStart_Click()
            End If
        ElseIf (Not update_completed_flag And (automatic_update Or automatic_upload)) Then
            lblItems.Text = String.Format(getConfigValueByKey(Localization.getParsedByKeyValue, "26"), (current_systemtimer / 1000))
            If current_systemtimer <= 0 Then
                ' cmdUpdate_Click disables the timer itself and resets the countdown, so this
                ' fires once per countdown.
                cmdUpdate_Click()
            End If
        End If
        ' When neither branch applies, the timer keeps ticking, and this keeps the value at zero
        ' instead of going ever more negative.
        If current_systemtimer < 0 Then current_systemtimer = 0
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' The close is always cancelled. The process ends only through End in
    ''' MainForm_ClosingByButton, so answering No to the confirmation keeps the window open.
    ''' </summary>
    Private Sub MainForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        MainForm_ClosingByButton()
        e.Cancel = True
    End Sub

    ''' <summary>
    ''' While an update is running, localization key "7" asks for confirmation. On Yes, the
    ''' temporary folder is deleted only if update_completed_flag is also set. In both exit paths
    ''' the log is written only when log_file_save is set.
    ''' </summary>
    Private Sub MainForm_ClosingByButton() Handles cmdClose.Click
        If run_update_flag Then
            Dim messagestring As String

            messagestring = getConfigValueByKey(Localization.getParsedByKeyValue, "7")
            If MsgBox(messagestring, MsgBoxStyle.YesNo, getConfigValueByKey(Localization.getParsedByKeyValue, "15")) = MsgBoxResult.Yes Then
                If isDirExist(base_path & "\" & update_temp_path) And update_completed_flag Then Directory.Delete(base_path & "\" & update_temp_path, True)
                timerControler.Enabled = False
                current_systemtimer = systemtimer
                If log_file_save Then ProgramLog.writeLogFile()
                End
            End If
        Else
            If log_file_save Then ProgramLog.writeLogFile()
            End
        End If
    End Sub

    ''' <summary>
    ''' The timer is stopped and the countdown reset before the confirmation, so declining it leaves
    ''' no countdown running.
    ''' </summary>
    Private Sub cmdProgramStart_Click() Handles cmdProgramStart.Click
        timerControler.Enabled = False
        current_systemtimer = systemtimer
        If run_update_flag Then
            Dim messagestring As String

            messagestring = getConfigValueByKey(Localization.getParsedByKeyValue, "7")
            If Not MsgBox(messagestring, MsgBoxStyle.YesNo, getConfigValueByKey(Localization.getParsedByKeyValue, "15")) = MsgBoxResult.Yes Then
                Exit Sub
            End If
        End If

        ' If the executable is missing, the updater stays open and shows keys "10" and "33"
        ' instead of exiting.
        If isFileExist(program_base_exe) Then
            If isDirExist(base_path & "\" & update_temp_path) Then Directory.Delete(base_path & "\" & update_temp_path, True)
            If log_file_save Then ProgramLog.writeLogFile()
            ' Shell starts the main program without waiting for it, and the updater then ends
            ' itself.
            Shell(program_base_exe, AppWinStyle.NormalFocus)
            End
        Else
            lblProcessName.Text = getConfigValueByKey(Localization.getParsedByKeyValue, "10") & " - " & getConfigValueByKey(Localization.getParsedByKeyValue, "33")
            Me.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Runs the whole update synchronously on the UI thread; the Me.Refresh calls repaint the
    ''' labels between steps. Every counter is reset and Update_List is emptied, so a repeated run
    ''' starts from nothing.
    ''' </summary>
    Private Sub cmdUpdate_Click() Handles cmdUpdate.Click
        Dim txtMessage As String
        Dim txtCaptionMsgbox As String

        timerControler.Enabled = False
        run_update_flag = True
        error_flag = False
        update_allowed_flag = True
        upload_allowed_flag = True
        update_completed_flag = False
        item_counter_max = 0
        item_counter = 0
        update_items_counter_max = 0
        update_items_counter = 0
        protocol_updates_counter = 0
        protocol_insert_counter = 0
        protocol_uploads_counter = 0
        need_update_counter = 0
        current_systemtimer = systemtimer
        Array.Resize(Update_List, 0)
        lblProcessName.Text = getConfigValueByKey(Localization.getParsedByKeyValue, "3")
        lblItems.Text = getConfigValueByKey(Localization.getParsedByKeyValue, "19")
        pbStatusLine.Value = 0
        pbStatusAll.Value = 0
        lblStatusValue.Text = "0%"
        lblItemsCounter.Text = task_name
        lblNeedUpdate.Text = need_update_name
        lblTimeRemain.Text = time_remain_name
        pbNotUpload.Visible = False
        Me.Refresh()
        ProgramLog.addMessage(error_area & "07 - Starte Update.")

        StartTime = Now()
        ' If the folder still does not exist after creation, cmdBreak_Click sets error_flag and
        ' the Else branch is skipped. update_completed_flag then stays False and the timer stays
        ' off.
        If Not isDirExist(base_path & "\" & update_temp_path) Then
            Directory.CreateDirectory(base_path & "\" & update_temp_path)
        End If
        If Not isDirExist(base_path & "\" & update_temp_path) Then
            txtCaptionMsgbox = getConfigValueByKey(Localization.getParsedByKeyValue, "15")
            txtMessage = getConfigValueByKey(Localization.getParsedByKeyValue, "10") & ":" & vbCrLf & vbCrLf & _
                         "  • " & getConfigValueByKey(Localization.getParsedByKeyValue, "16")
            MsgBox(txtMessage, MsgBoxStyle.Critical, txtCaptionMsgbox)
            ProgramLog.addMessage(error_area & "08 - Starte Update. Temporäres Verzeichnis konnte nicht erstellt werden.")
            cmdBreak_Click()
        Else
            ' A one-minute placeholder is shown until getRemainTime computes an estimate from
            ' StartTime and the item counters after the protocol list is fetched.
            lblTimeRemain.Text = time_remain_name & "00:01:00"
            If Not error_flag Then
                ProgramLog.addMessage(error_area & "09 - Update. Protokollliste abrufen.")
                getProtocolList()
            End If
            lblTimeRemain.Text = time_remain_name & getRemainTime(StartTime, update_items_counter, update_items_counter_max)
            If Not error_flag Then
                ProgramLog.addMessage(error_area & "10 - Update. Einträge aus dem Protokoll verarbeiten.")
                insertValue(Update_List)
            End If
            ' The download steps run only while error_flag is False and update_allowed_flag is
            ' still True. Once either changes, the remaining steps are skipped.
            If Not error_flag And update_allowed_flag Then
                ProgramLog.addMessage(error_area & "11 - Update. FTP-Dateiliste abrufen.")
                getFtpFileList()
            End If
            If Not error_flag And update_allowed_flag Then
                ProgramLog.addMessage(error_area & "12 - Update. FTP-Dateien downloaden.")
                runDownloadFiles()
            End If
            If Not error_flag And update_allowed_flag Then
                ProgramLog.addMessage(error_area & "13 - Update. Dateien aus dem temporären Verzeichnis kopieren.")
                overWriteFiles()
            End If
            ' Upload depends on upload_allowed_flag and the checkbox, not on update_allowed_flag,
            ' so it can run even when the update was blocked.
            If Not error_flag And upload_allowed_flag And chkUploadAllowed.Checked Then
                ProgramLog.addMessage(error_area & "14 - Update. Dateien auf den Server uploaden.")
                runUploadFiles()
            End If
            pbStatusLine.Value = 1000
            pbStatusAll.Value = 1000
            lblItemsCounter.Text = task_name & update_items_counter_max & " / " & update_items_counter_max
            lblStatusValue.Text = "100%"
            lblTimeRemain.Text = time_remain_name & "-"
            lblItems.Text = ""
            ' Success needs no error and neither update nor upload locked. In the other branch the
            ' lock messages are set one after another, and the error text is set last, so it wins.
            If Not error_flag And update_allowed_flag And upload_allowed_flag Then
                lblProcessName.Text = getConfigValueByKey(Localization.getParsedByKeyValue, "25")
                Me.Refresh()

                ' The temporary folder is deleted only on full success. In the other branch it is
                ' kept.
                If isDirExist(base_path & "\" & update_temp_path) Then
                    Directory.Delete(base_path & "\" & update_temp_path, True)
                End If
                ' need_update_counter chooses between key "12" and key "28" for the final status
                ' text.
                If need_update_counter > 0 Then
                    lblProcessName.Text = getConfigValueByKey(Localization.getParsedByKeyValue, "12")
                Else
                    lblProcessName.Text = getConfigValueByKey(Localization.getParsedByKeyValue, "28")
                End If
                lblItems.Text = ""
                ProgramLog.addMessage(error_area & "15 - Update. Update erfolgreich abgeschlossen.")
            Else
                If Not update_allowed_flag And upload_allowed_flag Then
                    lblProcessName.Text = getConfigValueByKey(Localization.getParsedByKeyValue, "10") & " - " & getConfigValueByKey(Localization.getParsedByKeyValue, "31")
                    ProgramLog.addMessage(error_area & "16 - Update. Update war gesperrt. Upload war erlaubt.")
                End If
                If Not upload_allowed_flag And update_allowed_flag Then
                    lblProcessName.Text = getConfigValueByKey(Localization.getParsedByKeyValue, "10") & " - " & getConfigValueByKey(Localization.getParsedByKeyValue, "32")
                    ProgramLog.addMessage(error_area & "17 - Update. Update war erlaubt. Upload war gesperrt.")
                End If
                If Not upload_allowed_flag And Not update_allowed_flag Then
                    lblProcessName.Text = getConfigValueByKey(Localization.getParsedByKeyValue, "10") & " - " & getConfigValueByKey(Localization.getParsedByKeyValue, "34")
                    ProgramLog.addMessage(error_area & "18 - Update. Update und Upload waren gesperrt.")
                End If
                If error_flag Then
                    lblProcessName.Text = getConfigValueByKey(Localization.getParsedByKeyValue, "10") & " - " & getConfigValueByKey(Localization.getParsedByKeyValue, "11")
                    ProgramLog.addMessage(error_area & "19 - Update. FEHLER! Mit einem Fehler beendet!")
                End If
                ' On any lock or error the log file is written regardless of log_file_save.
                ProgramLog.writeLogFile()
            End If
            Me.Refresh()
            run_update_flag = False

            ' Only an error-free run is marked completed and restarts the countdown. A lock
            ' without an error therefore still leads to the program-start countdown, while an
            ' error stops all automatic steps.
            If Not error_flag Then
                update_completed_flag = True
                timerControler.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only sets flags and a status text; it stops nothing itself. The gated steps in
    ''' cmdUpdate_Click check error_flag and are skipped afterwards.
    ''' </summary>
    Sub cmdBreak_Click()
        lblItems.Text = getConfigValueByKey(Localization.getParsedByKeyValue, "23")
        run_update_flag = False
        error_flag = True
    End Sub

End Class

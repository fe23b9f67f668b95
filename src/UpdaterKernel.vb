Imports System.IO

''' <summary>
''' Runs the update session as a series of steps that share module-level globals. getProtocolList
''' builds the upload list and parses the downloaded protocol file into Update_List. getFtpFileList
''' fetches the remote listing into FTP_File_List. runDownloadFiles and overWriteFiles use that
''' listing to stage files in the temp folder and then copy them under base_path. insertValue edits
''' local text files from protocol entries, and runUploadFiles sends local files the server lacks.
''' Every step advances update_items_counter against update_items_counter_max, which the
''' list-building steps add up.
''' </summary>
Module UpdaterKernel

    ''' <summary>
    ''' Collects the relative paths of local files to upload into upload_files, then downloads the
    ''' protocol list and parses it into Update_List. Both parts raise update_items_counter_max so
    ''' the overall bar has the right total. Missing FTP data, a missing downloaded list or an empty
    ''' list stop the method through MainForm.cmdBreak_Click without setting error_flag. Any
    ''' exception is logged and sets error_flag instead.
    ''' </summary>
    Sub getProtocolList()
        Dim dataIO As New DataIO

        Dim data() As String
        Dim data_count As Integer
        Dim parsed_data() As String
        Dim fileinformation As System.IO.FileInfo
        Dim file_is_ok As Boolean = False
        Dim local_files() As String

        Try
            ProgramLog.addMessage("019 - Protokollliste. Erstelle Dateiliste für Upload.")
            Dim counter_temp As Integer

            ' counter_temp indexes upload_files and restarts at 0 here, while
            ' protocol_uploads_counter only grows across calls.
            If IsArray(upload_dirs) = True Then
                counter_temp = 0

                For Each folder As String In upload_dirs
                    If isDirExist(base_path & "\" & folder & "\") = True Then
                        local_files = System.IO.Directory.GetFiles(base_path & "\" & folder & "\")

                        If IsArray(local_files) = True Then
                            For Each local_file As String In local_files
                                file_is_ok = False

                                If IsArray(upload_filestype) = True Then
                                    For Each File_Type As String In upload_filestype
                                        ' A file qualifies when its last three characters equal an
                                        ' entry of upload_filestype, so entries must be exactly
                                        ' three characters: "txt" matches "Logs\run.txt", but
                                        ' "html" can never match. With no type array at all, every
                                        ' file qualifies.
                                        If Right(local_file, 3) = File_Type Then
                                            file_is_ok = True
                                            Exit For
                                        End If
                                    Next
                                Else
                                    file_is_ok = True
                                End If

                                'Wenn File_OK' = False, Datei wird nicht in die UploadListe aufgenommen damit die Datei auch nichtmehr hochgeladen wird
                                fileinformation = New System.IO.FileInfo(local_file)
                                ' Empty files are dropped even when their type matches.
                                If fileinformation.Length <= 0 Then
                                    file_is_ok = False
                                End If

                                If file_is_ok = True Then
                                    ' Paths are stored relative to base_path. For example,
                                    ' base_path "C:\App" turns "C:\App\Logs\run.txt" into
                                    ' "Logs\run.txt". runUploadFiles later rebuilds both the local
                                    ' path and the remote "Files/" path from this form.
                                    local_file = Replace(local_file, base_path & "\", "")

                                    ' The array grows by one per accepted file, so counter_temp is
                                    ' always the next free index.
                                    Array.Resize(upload_files, counter_temp + 1)
                                    upload_files(counter_temp) = local_file

                                    counter_temp += 1
                                    protocol_uploads_counter += 1
                                End If
                            Next
                        End If
                    End If
                Next

                ' Each upload candidate counts as one step of the overall progress total.
                update_items_counter_max += protocol_uploads_counter
            End If

            ' All three FTP settings must be non-empty. In VB, comparing a String to Nothing is
            ' also true for an empty string.
            If Not ftp_adress = Nothing And Not ftp_user = Nothing And Not ftp_password = Nothing Then
                ' The transfer is only prepared here; ftpDownload below performs it into the temp
                ' folder under base_path.
                FTP_Protocol_List = New FTP(ftp_adress, ftp_user, ftp_password, "FileList/update_list.upd", base_path & "\" & update_temp_path & "\update_list.upd", False)
            Else
                ' The message is built from localized texts looked up by key in
                ' Localization.getParsedByKeyValue and shown as a critical message box before the
                ' break.
                Dim Text, statusText As String

                statusText = StringParser.getConfigValueByKey(Localization.getParsedByKeyValue, "15")
                Text = StringParser.getConfigValueByKey(Localization.getParsedByKeyValue, "10") & ":" & vbCrLf & vbCrLf & "  • " & StringParser.getConfigValueByKey(Localization.getParsedByKeyValue, "17")

                MsgBox(Text, MsgBoxStyle.Critical, statusText)

                ProgramLog.addMessage("020 - Protokollliste. FEHLER! FTP-Daten sind nicht vorhanden!")
                MainForm.cmdBreak_Click()
                Exit Sub
            End If

            MainForm.lblItems.Text = StringParser.getConfigValueByKey(Localization.getParsedByKeyValue, "21")
            MainForm.Refresh()

            ProgramLog.addMessage("021 - Protokollliste. Rufe die Protokollliste ab.")

            ' Success is judged only by whether the file then exists on disk.
            FTP_Protocol_List.ftpDownload()

            If isFileExist(base_path & "\" & update_temp_path & "\update_list.upd") = False Then
                Dim Text, statusText As String

                statusText = StringParser.getConfigValueByKey(Localization.getParsedByKeyValue, "15")
                Text = StringParser.getConfigValueByKey(Localization.getParsedByKeyValue, "10") & ":" & vbCrLf & vbCrLf & "  • " & StringParser.getConfigValueByKey(Localization.getParsedByKeyValue, "18")

                MsgBox(Text, MsgBoxStyle.Critical, statusText)

                ProgramLog.addMessage("022 - Protokollliste. FEHLER! Protokollliste konnte nicht abgerufen werden!")
                MainForm.cmdBreak_Click()
                Exit Sub
            End If

            ProgramLog.addMessage("023 - Protokollliste. Protokollliste verarbeiten.")

            dataIO.setFilePath = base_path & "\" & update_temp_path & "\update_list.upd"

            dataIO.readData()
            ' An empty list is handled like a missing one, but with only a log entry and no
            ' message box.
            If dataIO.getOutputData = Nothing Then
                ProgramLog.addMessage("024 - Protokollliste. FEHLER! Protokollliste ist leer!")
                MainForm.cmdBreak_Click()
                Exit Sub
            End If

            MainForm.lblItems.Text = StringParser.getConfigValueByKey(Localization.getParsedByKeyValue, "22")
            MainForm.Refresh()


            ' The list is line-based with CRLF line ends. Each line becomes one UpdateProtocol
            ' entry, with fields separated by semicolons.
            dataIO.setParsedData = Split(dataIO.getOutputData, vbCrLf)
            data = dataIO.getParsedData
            data_count = data.Length

            ' Every line, blank lines included, is added to the overall progress total.
            update_items_counter_max += data_count

            counter_temp = 0

            For Each data_line As String In data
                ' Field order: 0 action, 1 source path, 2 source size, 3 source date, 4 source
                ' text, 5 target path, 6 target size, 7 target date, 8 target text. For example,
                ' "INSERT;cfg.ini;;;new;cfg.ini;;;old" gives action INSERT, source text "new",
                ' target path "cfg.ini" and target text "old", with both sizes set to Nothing and
                ' both date setters skipped. Trailing fields may be left out; each Length check
                ' below guards its index.
                parsed_data = Split(data_line, ";")

                'Zeilen ohne Inhalt (Leerzeile) überspringen
                If Not parsed_data(0) = Nothing Then
                    Array.Resize(Update_List, counter_temp + 1)
                    ' Entries are packed densely, because counter_temp only advances for kept
                    ' lines, so skipped blank lines leave no gaps.
                    Update_List(counter_temp) = New UpdateProtocol(Trim(parsed_data(0)))

                    If parsed_data.Length >= 1 Then
                        Update_List(counter_temp).setAction_type = Trim(parsed_data(0))

                        ' protocol_insert_counter counts the entries insertValue acts on and
                        ' becomes the maximum of its per-step bar.
                        If Trim(parsed_data(0)) = "INSERT" Or Trim(parsed_data(0)) = "INSERT_BEFOR" Or Trim(parsed_data(0)) = "INSERT_AFTER" Or Trim(parsed_data(0)) = "UPDATE" Or Trim(parsed_data(0)) = "UPLOAD" Then
                            protocol_insert_counter += 1
                        End If
                    End If
                    If parsed_data.Length >= 2 Then
                        Update_List(counter_temp).setS_file_path = Trim(parsed_data(1))
                    End If
                    If parsed_data.Length >= 3 Then
                        ' An empty size field explicitly sets the size to Nothing; any other text
                        ' is passed to the setter as it stands.
                        If Trim(parsed_data(2)) = Nothing Then
                            Update_List(counter_temp).setS_file_size = Nothing
                        Else
                            Update_List(counter_temp).setS_file_size = Trim(parsed_data(2))
                        End If
                    End If
                    If parsed_data.Length >= 4 Then
                        If Not Trim(parsed_data(3)) = Nothing Then
                            ' A date is stored only when IsDate accepts it; otherwise the setter
                            ' is not called for this entry.
                            If IsDate(Trim(parsed_data(3))) Then
                                Update_List(counter_temp).setS_file_date = Trim(parsed_data(3))
                            End If
                        End If
                    End If
                    If parsed_data.Length >= 5 Then
                        Update_List(counter_temp).setS_source = Trim(parsed_data(4))
                    End If
                    If parsed_data.Length >= 6 Then
                        Update_List(counter_temp).setT_file_path = Trim(parsed_data(5))
                    End If
                    If parsed_data.Length >= 7 Then
                        If Trim(parsed_data(6)) = Nothing Then
                            Update_List(counter_temp).setT_file_size = Nothing
                        Else
                            Update_List(counter_temp).setT_file_size = Trim(parsed_data(6))
                        End If
                    End If
                    If parsed_data.Length >= 8 Then
                        If Not Trim(parsed_data(7)) = Nothing Then
                            If IsDate(Trim(parsed_data(7))) Then
                                Update_List(counter_temp).setT_file_date = Trim(parsed_data(7))
                            End If
                        End If
                    End If
                    If parsed_data.Length >= 9 Then
                        Update_List(counter_temp).setT_source = Trim(parsed_data(8))
                    End If

                    ' Every parsed entry starts with its update flag cleared.
                    Update_List(counter_temp).setUpdate = False

                    counter_temp += 1
                End If
            Next

            ProgramLog.addMessage("025 - Protokollliste. Protokollliste erfolgreich verarbeitet.")
        Catch e As Exception
            ' Entries parsed before an exception stay in Update_List, and the caller sees only
            ' error_flag.
            ProgramLog.addMessage("026 - Protokollliste. FEHLER! Globaler Fehler im Modul Protokollliste!")

            error_flag = True
        End Try
    End Sub

    ''' <summary>
    ''' Fetches the listing of the server's "Files/" folder into FTP_File_List. runDownloadFiles,
    ''' overWriteFiles and runUploadFiles all read this listing afterwards, so this method must run
    ''' before them.
    ''' </summary>
    Sub getFtpFileList()
        Try
            ProgramLog.addMessage("027 - FTP-Dateiliste. FTP-Dateiliste abrufen.")

            MainForm.lblProcessName.Text = StringParser.getConfigValueByKey(Localization.getParsedByKeyValue, "29")
            ' Resets both bars and the percent label before the blocking listing call. DoEvents
            ' lets the form repaint first.
            MainForm.pbStatusAll.Value = 0
            MainForm.pbStatusLine.Value = 0
            MainForm.lblStatusValue.Text = "0%"

            Application.DoEvents()

            If Not ftp_adress = Nothing And Not ftp_user = Nothing And Not ftp_password = Nothing Then
                FTP_File_List = New FTP(ftp_adress & "/Files/", ftp_user, ftp_password, "", "", False)

                FTP_File_List.ftpGetFiles()

                ' Counts every slot of the listing, including any Nothing slots the later loops
                ' skip. The total is doubled because runDownloadFiles and overWriteFiles each
                ' advance update_items_counter once per non-Nothing entry; for example, 40 remote
                ' files add 80 steps.
                protocol_updates_counter = FTP_File_List.getFtp_file_list.Length
                update_items_counter_max += (protocol_updates_counter * 2)

                ProgramLog.addMessage("028 - FTP-Dateiliste. FTP-Dateiliste wurde abgerufen.")
            Else
                ' Missing FTP data is only logged. error_flag stays unset, and FTP_File_List is
                ' left as it was.
                ProgramLog.addMessage("029 - FTP-Dateiliste. FTP-Dateiliste konnte nicht abgerufen werden. FTP-Daten fehlen.")
            End If

        Catch e As Exception
            ProgramLog.addMessage("030 - FTP-Dateiliste. FEHLER! Globaler Fehler im Modul FTP-Dateiliste!")

            error_flag = True
        End Try
    End Sub

    ''' <summary>
    ''' Downloads into the temp folder each remote file that is missing locally or differs from the
    ''' local copy, without touching the files under base_path; overWriteFiles copies them over
    ''' later from the same listing. The per-step bar runs over protocol_updates_counter.
    ''' </summary>
    Sub runDownloadFiles()
        Dim update_flag As Boolean = False
        Dim reload_file As System.IO.FileInfo
        Dim local_file As String
        Dim ftp As FTP
        Dim ftp_data As FTPFileInfo() = Nothing
        Dim ftp_file As FTPFileInfo
        Dim pg_value As Short = 0
        Dim ftp_file_subdir_temp As String = Nothing
        Dim ftp_file_name_temp As String = Nothing
        Dim file_is_privat As Boolean = False
        Dim file_marker_temp As String = Nothing

        Try
            ProgramLog.addMessage("031 - Download. Starte Download.")

            If Not ftp_adress = Nothing And Not ftp_user = Nothing And Not ftp_password = Nothing Then
                item_counter_max = protocol_updates_counter
                item_counter = 0

                MainForm.pbStatusLine.Value = 0

                ' Relies on FTP_File_List already holding the listing from getFtpFileList.
                ftp_data = FTP_File_List.getFtp_file_list

                If IsArray(ftp_data) = True Then
                    ProgramLog.addMessage("032 - Download. FTP-Liste ist vorhanden.")

                    For Each ftp_file In ftp_data
                        If Not ftp_file Is Nothing Then
                            update_flag = False

                            ' With private entries enabled, a marker text inside a remote name
                            ' flags the file as private; matching ignores case on both sides.
                            ' file_marker_temp keeps the marker exactly as cased in the remote
                            ' name, for use in the download request.
                            If privateentryuse = True Then
                                If InStr(LCase(ftp_file.getFtp_file_name), LCase(privateentrymarker)) > 0 Then
                                    file_is_privat = True
                                    file_marker_temp = Mid(ftp_file.getFtp_file_name, InStr(LCase(ftp_file.getFtp_file_name), LCase(privateentrymarker)), Len(privateentrymarker))
                                Else
                                    file_is_privat = False
                                End If

                                ' CompareMethod.Text makes the removal case-insensitive, like the
                                ' search above. Names without the marker pass through unchanged,
                                ' so local and temp names never carry it.
                                ftp_file.setFtp_file_name = Replace(ftp_file.getFtp_file_name, privateentrymarker, "", , , CompareMethod.Text)
                            End If

                            ' The local path joins base_path, the remote subdir and the name. An
                            ' empty subdir gives base_path\name.
                            local_file = base_path & "\" & IIf(Not ftp_file.getFtp_file_subdir = Nothing, ftp_file.getFtp_file_subdir & "\", "") & ftp_file.getFtp_file_name

                            If Not isFileExist(local_file) Then
                                'Datei existiert lokal nicht
                                update_flag = True
                            Else
                                reload_file = New System.IO.FileInfo(local_file)

                                ' A local copy is refreshed when the sizes differ or the remote
                                ' date is newer than the local write time, but never when the
                                ' remote size is zero or less. For example, remote 2048 bytes
                                ' against local 2000 bytes triggers a download, while equal sizes
                                ' with an older remote date do not.
                                If (Not ftp_file.getFtp_file_size = reload_file.Length Or ftp_file.getFtp_file_date > reload_file.LastWriteTime) And ftp_file.getFtp_file_size > 0 Then
                                    'Datei muss neu geladen werden
                                    update_flag = True
                                End If
                            End If
                            If update_flag = True Then
                                MainForm.lblProcessName.Text = StringParser.getConfigValueByKey(Localization.getParsedByKeyValue, "5")
                                MainForm.lblProcessName.Invalidate()

                                ' The temp folder is flat: slashes in the remote subdir become the
                                ' token "aaandtzzz", which also closes the prefix. Subdir "a/b"
                                ' with name "x.txt" gives "aaaandtzzzbaaandtzzzx.txt", and an
                                ' empty subdir gives "aaandtzzzx.txt". overWriteFiles builds the
                                ' same name to find the staged copy.
                                ftp_file_subdir_temp = Replace(ftp_file.getFtp_file_subdir, "/", "aaandtzzz") & "aaandtzzz"

                                If privateentryuse = True And file_is_privat = True Then
                                    ' The request path puts the saved marker back in front of the
                                    ' stripped name, while the temp target keeps the stripped
                                    ' name.
                                    ftp_file_name_temp = file_marker_temp & ftp_file.getFtp_file_name
                                Else
                                    ftp_file_name_temp = ftp_file.getFtp_file_name
                                End If

                                ' Thumbs.db is never fetched. Both the final local path and the
                                ' temp path must resolve under their folders, so names whose ".."
                                ' parts climb out are skipped.
                                If Not ftp_file.getFtp_file_name = "Thumbs.db" And isInsideFolder(base_path, local_file) And isInsideFolder(base_path & "\" & update_temp_path, base_path & "\" & update_temp_path & "\" & ftp_file_subdir_temp & ftp_file.getFtp_file_name) Then
                                    ' A copy already staged in the temp folder is not fetched
                                    ' again.
                                    If Not isFileExist(base_path & "\" & update_temp_path & "\" & ftp_file_subdir_temp & ftp_file.getFtp_file_name) Then
                                        ftp = New FTP(ftp_adress, ftp_user, ftp_password, "Files/" & IIf(Not ftp_file.getFtp_file_subdir = Nothing, ftp_file.getFtp_file_subdir & "/", "") & ftp_file_name_temp, base_path & "\" & update_temp_path & "\" & ftp_file_subdir_temp & ftp_file.getFtp_file_name, False)

                                        ftp.ftpDownload()
                                    End If
                                End If

                                ' error_flag is global. Once it is set, the method returns at
                                ' once, without advancing counters or bars for this file.
                                If error_flag = True Then
                                    Exit Sub
                                End If
                            Else
                                MainForm.lblProcessName.Text = StringParser.getConfigValueByKey(Localization.getParsedByKeyValue, "29")
                            End If

                            MainForm.lblItems.Text = ftp_file.getFtp_file_name
                            MainForm.lblItems.Invalidate()

                            ' Progress advances for every listed entry, downloaded or not, so the
                            ' bars reach the totals set up by getFtpFileList.
                            update_items_counter += 1
                            MainForm.lblItemsCounter.Text = task_name & update_items_counter & " / " & update_items_counter_max
                            MainForm.lblItemsCounter.Invalidate()

                            MainForm.lblTimeRemain.Text = time_remain_name & getRemainTime(StartTime, update_items_counter, update_items_counter_max)
                            MainForm.lblTimeRemain.Invalidate()


                            item_counter += 1
                            ' Both bars use a 0 to 1000 scale, and the label shows a tenth of it
                            ' rounded; for example, 457 displays "46%".
                            pg_value = getProgressbarValue(item_counter, item_counter_max, 1000)
                            MainForm.pbStatusLine.Value = pg_value
                            MainForm.pbStatusLine.Invalidate()

                            pg_value = getProgressbarValue(update_items_counter, update_items_counter_max, 1000)

                            MainForm.pbStatusAll.Value = pg_value
                            MainForm.pbStatusAll.Invalidate()
                            MainForm.lblStatusValue.Text = Math.Round(pg_value / 10, 0) & "%"
                            MainForm.lblStatusValue.Invalidate()

                            ' DoEvents processes pending window messages, so the invalidated
                            ' controls repaint between files.
                            Application.DoEvents()
                        End If
                    Next
                End If
            Else
                ProgramLog.addMessage("033 - Download. FEHLER! FTP-Daten fehlen!")
            End If
        Catch e As Exception
            ProgramLog.addMessage("034 - Download. FEHLER! Globaler Fehler im Modul Run Download!")

            error_flag = True
        End Try
    End Sub

    ''' <summary>
    ''' Copies each staged file from the temp folder over its place under base_path, using the same
    ''' flattened temp names as runDownloadFiles. Entries with no staged copy are only counted. The
    ''' method reads GlobalVariable.FTP_File_List, so getFtpFileList and runDownloadFiles must run
    ''' first.
    ''' </summary>
    Sub overWriteFiles()
        Dim dateiname As String
        Dim ftp_file_list As FTPFileInfo()
        Dim pg_value As Short = 0
        Dim ftp_file_subdir_temp As String = Nothing
        Dim ftp_file As FTPFileInfo

        Try
            item_counter_max = protocol_updates_counter
            item_counter = 0

            MainForm.pbStatusLine.Value = 0

            ftp_file_list = GlobalVariable.FTP_File_List.getFtp_file_list

            ProgramLog.addMessage("035 - Kopieren. Starte das Kopieren der Dateien.")

            If IsArray(ftp_file_list) = True Then
                ProgramLog.addMessage("036 - Kopieren. FTP-Dateiliste ist vorhanden.")

                For Each ftp_file In ftp_file_list
                    If Not ftp_file Is Nothing Then
                        dateiname = base_path & "\" & IIf(Not ftp_file.getFtp_file_subdir = Nothing, ftp_file.getFtp_file_subdir & "\", "") & ftp_file.getFtp_file_name
                        ftp_file_subdir_temp = Replace(ftp_file.getFtp_file_subdir, "/", "aaandtzzz") & "aaandtzzz"

                        ' A staged copy must exist and both paths must resolve inside their
                        ' folders. need_update_counter then counts each file handled here.
                        If isFileExist(base_path & "\" & update_temp_path & "\" & ftp_file_subdir_temp & ftp_file.getFtp_file_name) And isInsideFolder(base_path, dateiname) And isInsideFolder(base_path & "\" & update_temp_path, base_path & "\" & update_temp_path & "\" & ftp_file_subdir_temp & ftp_file.getFtp_file_name) Then
                            MainForm.lblProcessName.Text = StringParser.getConfigValueByKey(Localization.getParsedByKeyValue, "4")

                            need_update_counter += 1
                            MainForm.lblNeedUpdate.Text = need_update_name & need_update_counter

                            Try
                                ' Turns forward slashes after base_path into backslashes. For
                                ' example, "C:\App\a/b\x.txt" becomes "C:\App\a\b\x.txt".
                                dateiname = base_path & Replace(Mid(dateiname, Len(base_path) + 1), "/", "\")

                                ' When isDirExist finds no such path, makeDirectory is called with
                                ' the full file path. A False return sets error_flag and ends the
                                ' copy run immediately.
                                If Not isDirExist(dateiname) Then
                                    If Not makeDirectory(dateiname) Then
                                        error_flag = True
                                        Exit Sub
                                    End If
                                End If

                                ' Thumbs.db is counted but never copied.
                                If Not ftp_file.getFtp_file_name = "Thumbs.db" Then
                                    'Datei kopieren
                                    FileCopy(base_path & "\" & update_temp_path & "\" & ftp_file_subdir_temp & ftp_file.getFtp_file_name, dateiname)
                                End If

                            Catch e As Exception

                                ' A failed copy or directory step sets error_flag, calls the
                                ' form's break handler and abandons the remaining files. The outer
                                ' handler is not reached, so no log entry is written.
                                error_flag = True

                                MainForm.cmdBreak_Click()
                                Exit Sub
                            End Try
                        Else
                            MainForm.lblProcessName.Text = StringParser.getConfigValueByKey(Localization.getParsedByKeyValue, "29")
                        End If

                        MainForm.lblItems.Text = ftp_file.getFtp_file_name

                        'Zähler hochzählen
                        update_items_counter += 1
                        ' Overall progress advances for every non-Nothing entry, copied or not.
                        ' This matches the second half of the doubled count from getFtpFileList.
                        MainForm.lblItemsCounter.Text = task_name & update_items_counter & " / " & update_items_counter_max

                        MainForm.lblTimeRemain.Text = time_remain_name & getRemainTime(StartTime, update_items_counter, update_items_counter_max)

                        item_counter += 1
                        pg_value = getProgressbarValue(item_counter, item_counter_max, 1000)

                        MainForm.pbStatusLine.Value = pg_value

                        pg_value = getProgressbarValue(update_items_counter, update_items_counter_max, 1000)

                        MainForm.pbStatusAll.Value = pg_value
                        MainForm.lblStatusValue.Text = Math.Round(pg_value / 10, 0) & "%"

                        Application.DoEvents()
                    End If
                Next
            End If
        Catch e As Exception
            ProgramLog.addMessage("037 - Kopieren. FEHLER! Globaler Fehler im Modul WriteFiles!")

            error_flag = True
        End Try
    End Sub

    ''' <summary>
    ''' Applies the text edits of the protocol entries to local files and reads the STOP switches.
    ''' The method has no exception handler of its own, so any failure propagates to the caller.
    ''' </summary>
    Sub insertValue(ByRef Update_List_Temp() As UpdateProtocol)
        Dim dataIO As New DataIO
        Dim data As String
        Dim local_file As String
        Dim reload_file As System.IO.FileInfo
        Dim file_changed As Boolean = False
        Dim pg_value As Short = 0

        Dim action_type As String = Nothing

        ProgramLog.addMessage("038 - Ersetzen. Einträge aus der Protokolldatei werden verarbeitet.")

        If IsArray(Update_List_Temp) = True Then
            ' The per-step bar uses protocol_insert_counter, while the loop below advances the
            ' counters for every entry, including actions it ignores.
            item_counter_max = protocol_insert_counter
            item_counter = 0

            MainForm.pbStatusLine.Value = 0

            ProgramLog.addMessage("039 - Ersetzen. Protokollliste ist vorhanden.")

            For Each Update_Entry As UpdateProtocol In Update_List_Temp
                action_type = Update_Entry.getAction_type

                If action_type = "INSERT" Or action_type = "INSERT_BEFOR" Or action_type = "INSERT_AFTER" Or action_type = "UPDATE" Or action_type = "UPLOAD" Then

                    ' An UPDATE or UPLOAD entry whose source text is "STOP", in any case, clears
                    ' update_allowed_flag or upload_allowed_flag; the UPLOAD case also shows
                    ' pbNotUpload. Neither flag is set back to True here.
                    If action_type = "UPDATE" Then
                        If UCase(Update_Entry.getS_source) = "STOP" Then
                            update_allowed_flag = False
                        End If
                    End If

                    If action_type = "UPLOAD" Then
                        If UCase(Update_Entry.getS_source) = "STOP" Then
                            MainForm.pbNotUpload.Visible = True
                            upload_allowed_flag = False
                        End If
                    End If

                    MainForm.lblProcessName.Text = StringParser.getConfigValueByKey(Localization.getParsedByKeyValue, "4")

                    ' Only the three INSERT actions raise need_update_counter. UPDATE and UPLOAD
                    ' still go through the file handling below.
                    If Not action_type = "UPDATE" And Not action_type = "UPLOAD" Then
                        need_update_counter += 1
                    End If

                    MainForm.lblNeedUpdate.Text = need_update_name & need_update_counter

                    MainForm.Refresh()

                    ' The target path is relative to base_path. The edit happens only when the
                    ' file exists and resolves inside base_path.
                    local_file = base_path & "\" & Update_Entry.getT_file_path

                    dataIO.setFilePath = local_file

                    If isFileExist(local_file) And isInsideFolder(base_path, local_file) Then
                        file_changed = False

                        reload_file = New System.IO.FileInfo(local_file)

                        ' The protocol's target size and date are replaced by the real file's
                        ' values before the comparison.
                        Update_Entry.setT_file_size = reload_file.Length
                        Update_Entry.setT_file_date = reload_file.LastWriteTime

                        ' When both sizes are non-zero and both dates are set, the file is edited
                        ' only if the sizes differ or the source date is newer; for example,
                        ' source size 120 against an actual 118 triggers the edit. If any of the
                        ' four values is missing, the edit always runs.
                        If Update_Entry.getS_file_size <> 0 And Update_Entry.getT_file_size <> 0 And Update_Entry.getS_file_date <> Nothing And Update_Entry.getT_file_date <> Nothing Then
                            If Update_Entry.getS_file_size <> Update_Entry.getT_file_size Or Update_Entry.getS_file_date > Update_Entry.getT_file_date Then
                                'Datei muss neu bearbeitet werden
                                file_changed = True
                            End If
                        Else
                            file_changed = True
                        End If

                        If file_changed = True Then
                            dataIO.readData()
                            data = dataIO.getOutputData

                            If Not data = Nothing Then
                                ' A literal backslash-n in the source text stands for a line break
                                ' and becomes CRLF before any replacement.
                                Update_Entry.setS_source = Replace(Update_Entry.getS_source, "\n", vbCrLf)

                                ' Replace acts on every occurrence of the target text. With data
                                ' "a<X>b", target "<X>" and source "Y", INSERT gives "aYb",
                                ' INSERT_BEFOR gives "aY<X>b" and INSERT_AFTER gives "a<X>Yb". If
                                ' the target text is absent, the data stays as read.
                                If action_type = "INSERT" Then
                                    'ganzen Text ersetzen
                                    data = Replace(data, Update_Entry.getT_source, Update_Entry.getS_source)
                                End If

                                If action_type = "INSERT_BEFOR" Then
                                    'Text vor dem String einsetzen
                                    data = Replace(data, Update_Entry.getT_source, Update_Entry.getS_source & Update_Entry.getT_source)
                                End If

                                If action_type = "INSERT_AFTER" Then
                                    'Text hinter dem String einsetzen
                                    data = Replace(data, Update_Entry.getT_source, Update_Entry.getT_source & Update_Entry.getS_source)
                                End If

                                ' For UPDATE and UPLOAD no branch above matches, so the content
                                ' read is passed back to writeData unchanged.
                                dataIO.setOutputData = data

                                dataIO.writeData()
                            End If
                        End If
                    End If
                Else
                    ' Entries with any other action only update the process label and the
                    ' counters.
                    MainForm.lblProcessName.Text = StringParser.getConfigValueByKey(Localization.getParsedByKeyValue, "29")
                End If

                MainForm.lblItems.Text = Update_Entry.getT_file_path

                'Zähler hochzählen
                update_items_counter += 1
                MainForm.lblItemsCounter.Text = task_name & update_items_counter & " / " & update_items_counter_max

                MainForm.lblTimeRemain.Text = time_remain_name & getRemainTime(StartTime, update_items_counter, update_items_counter_max)

                item_counter += 1
                pg_value = getProgressbarValue(item_counter, item_counter_max, 1000)

                MainForm.pbStatusLine.Value = pg_value

                pg_value = getProgressbarValue(update_items_counter, update_items_counter_max, 1000)

                MainForm.pbStatusAll.Value = pg_value
                MainForm.lblStatusValue.Text = Math.Round(pg_value / 10, 0) & "%"

                Application.DoEvents()
            Next
        End If
    End Sub

    ''' <summary>
    ''' Uploads each upload_files entry that exists locally and has no entry with the same name and
    ''' directory in FTP_File_List. Sizes and dates are not compared, so a file already on the
    ''' server is not sent again. The per-step bar runs over protocol_uploads_counter.
    ''' </summary>
    Sub runUploadFiles()
        Dim local_file As String
        Dim file_change As Boolean = False
        Dim ftp As FTP
        Dim ftp_data As FTPFileInfo()
        Dim pg_value As Short = 0
        Dim path_temp, file_temp As String

        Try
            ProgramLog.addMessage("040 - Upload. Starte Upload der lokalen Dateien.")

            If Not ftp_adress = Nothing And Not ftp_user = Nothing And Not ftp_password = Nothing Then

                item_counter_max = protocol_uploads_counter
                item_counter = 0

                MainForm.pbStatusLine.Value = 0

                ' The remote listing from getFtpFileList decides which files count as already
                ' present.
                ftp_data = FTP_File_List.getFtp_file_list

                If IsArray(upload_files) = True Then

                    ProgramLog.addMessage("041 - Upload. Uploadliste ist vorhanden.")

                    For Each file_name As String In upload_files

                        If Not file_name Is Nothing Then
                            file_change = False

                            local_file = base_path & "\" & file_name
                            ' Splits the relative path at its last backslash: "Logs\run.txt" gives
                            ' file_temp "run.txt" and path_temp "Logs". getProtocolList stores
                            ' each path with a folder part from upload_dirs.
                            file_temp = Right(file_name, file_name.Length - InStrRev(file_name, "\"))
                            path_temp = Left(file_name, InStrRev(file_name, "\") - 1)

                            If Not isFileExist(local_file) Then
                                'Datei existiert lokal nicht
                                file_change = False
                            Else

                                'Prüfen ob die Datei auf dem ftp liegt
                                If IsArray(ftp_data) = True Then
                                    Dim temp_file_path As String

                                    ' A file is assumed new until a remote entry with the same
                                    ' name and backslash-converted subdir is found. The loop keeps
                                    ' scanning after a match.
                                    file_change = True

                                    For Each ftp_file As FTPFileInfo In ftp_data
                                        If Not ftp_file Is Nothing Then
                                            temp_file_path = Replace(ftp_file.getFtp_file_subdir, "/", "\")

                                            If ftp_file.getFtp_file_name = file_temp And temp_file_path = path_temp Then
                                                'Datei existiert auf dem FTP-Server und muss nicht hochgeladen werden
                                                file_change = False
                                            End If
                                        End If
                                    Next
                                Else
                                    ' Without a remote listing, every existing local file is
                                    ' uploaded.
                                    file_change = True
                                End If
                            End If
                            If file_change = True Then
                                MainForm.lblProcessName.Text = StringParser.getConfigValueByKey(Localization.getParsedByKeyValue, "6")
                                MainForm.lblProcessName.Invalidate()

                                need_update_counter += 1
                                MainForm.lblNeedUpdate.Text = need_update_name & need_update_counter

                                MainForm.lblNeedUpdate.Invalidate()

                                ' The remote path is "Files/" plus the relative path as stored,
                                ' backslashes included.
                                ftp = New FTP(ftp_adress, ftp_user, ftp_password, "Files/" & file_name, base_path & "\" & file_name, False)

                                ftp.ftpUpload()

                                ' error_flag is global. When it is set after the upload, the
                                ' failing path is logged and the remaining files are skipped.
                                If error_flag = True Then
                                    ProgramLog.addMessage("042 - Upload. FEHLER! Datei '" & base_path & "\" & file_name & "' konnte nicht uploadet werden!")
                                    Exit Sub
                                End If
                            Else
                                MainForm.lblProcessName.Text = StringParser.getConfigValueByKey(Localization.getParsedByKeyValue, "29")
                                MainForm.lblProcessName.Invalidate()
                            End If

                            MainForm.lblItems.Text = file_name
                            MainForm.lblItems.Invalidate()

                            ' Counters and bars advance for every listed file, uploaded or not.
                            update_items_counter += 1
                            MainForm.lblItemsCounter.Text = task_name & update_items_counter & " / " & update_items_counter_max
                            MainForm.lblItemsCounter.Invalidate()


                            MainForm.lblTimeRemain.Text = time_remain_name & getRemainTime(StartTime, update_items_counter, update_items_counter_max)
                            MainForm.lblTimeRemain.Invalidate()

                            item_counter += 1
                            pg_value = getProgressbarValue(item_counter, item_counter_max, 1000)

                            MainForm.pbStatusLine.Value = pg_value
                            MainForm.pbStatusLine.Invalidate()

                            pg_value = getProgressbarValue(update_items_counter, update_items_counter_max, 1000)

                            MainForm.pbStatusAll.Value = pg_value
                            MainForm.pbStatusAll.Invalidate()
                            MainForm.lblStatusValue.Text = Math.Round(pg_value / 10, 0) & "%"
                            MainForm.lblStatusValue.Invalidate()

                            Application.DoEvents()
                        End If
                    Next
                End If

            Else
                ProgramLog.addMessage("043 - Upload. FEHLER! FTP-Daten fehlen!")
            End If
        Catch e As Exception
            ProgramLog.addMessage("044 - Upload. FEHLER! Globaler Fehler im Modul UploadFiles!")

            error_flag = True
        End Try
    End Sub

    ''' <summary>
    ''' Appends a dot to the process label on each call as a busy indicator. Once the text reaches
    ''' 50 characters, it resets to the localized text for key "29".
    ''' </summary>
    Sub updateProcessName()
        If MainForm.lblProcessName.Text.Length < 50 Then
            MainForm.lblProcessName.Text = MainForm.lblProcessName.Text & "."
        Else
            MainForm.lblProcessName.Text = StringParser.getConfigValueByKey(Localization.getParsedByKeyValue, "29")

        End If
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Resolves both paths with Path.GetFullPath, so ".." parts collapse before the prefix test.
    ''' The trailing backslash stops a sibling such as "C:\App2" from passing for folder "C:\App",
    ''' and "C:\App\..\Other\x.dll" fails because it resolves outside. Case is ignored, and a path
    ''' GetFullPath rejects gives False.
    ''' </summary>
    Private Function isInsideFolder(ByVal folder As String, ByVal file_path As String) As Boolean
        Try
            Dim folder_full As String = Path.GetFullPath(folder & "\")
            Dim file_full As String = Path.GetFullPath(file_path)
            Return file_full.StartsWith(folder_full, StringComparison.OrdinalIgnoreCase)
        Catch e As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Advances the line bar by 10 on the 0 to 1000 scale and wraps to 0 once it would pass 1000.
    ''' From 995 the next call shows 0, while 990 first goes to 1000.
    ''' </summary>
    Sub updateProgressBar()
        Dim ProgressBar As Short = 0

        ProgressBar = MainForm.pbStatusLine.Value

        ProgressBar += 10

        If ProgressBar > 1000 Then
            ProgressBar = 0
        End If

        MainForm.pbStatusLine.Value = ProgressBar
        Application.DoEvents()
    End Sub

End Module

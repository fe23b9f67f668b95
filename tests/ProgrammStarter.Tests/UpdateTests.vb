''' <summary>
''' Runs the update against a real FTP server process that serves a folder built for each test, and
''' checks the program folder, the server folder and the status label. An update list holds
''' ;-separated lines whose first field picks the action; RunUpdate writes that list to
''' FileList/update_list.upd, puts the files under Files/, and kills the server when the update
''' returns. The last tests call getFtpFileList and insertValue directly to check how the listing is
''' parsed and how text edits land.
''' </summary>
Public Class UpdateTests

    ''' <summary>Makes a server folder beside the program folder with the given update list and files, and runs cmdUpdate_Click against it.</summary>
    Private Function RunUpdate(ByVal update_list As String, ByVal ParamArray server_files As String()) As String
        ' The server folder sits beside the program folder, named after it with "_server", so
        ' downloads and uploads never share a directory.
        Dim server_folder As String = base_path & "_server"
        WriteFile(Path.Combine(server_folder, "FileList", "update_list.upd"), update_list)
        ' Files/saves exists even when no file is listed, so uploads from saves have a target;
        ' other upload folders get none.
        Directory.CreateDirectory(Path.Combine(server_folder, "Files", "saves"))
        For Each server_file As String In server_files
            ' Each file holds its own relative name as its text, so a download can be checked by
            ' reading it back.
            WriteFile(Path.Combine(server_folder, "Files", server_file), server_file)
        Next
        Dim server As Process = StartFtpServer(server_folder)
        Try
            CallPrivate(MainWindow, "cmdUpdate_Click")
        Finally
            ' Killed in Finally so a failing update can't leave the server running on its port.
            server.Kill()
        End Try
        Return server_folder
    End Function

    <Fact>
    Public Sub UpdateEditsFilesAndCopiesNewOnesIntoTheProgramFolder()
        WriteFile(Path.Combine(NewProgramFolder(), "main.ini"), "[PROGRAM]" & vbCrLf & "version=1")
        ' same size as the server's file and newer: already current
        WriteFile(Path.Combine(base_path, "current.txt"), "CURRENT.TXT")
        ' The local current.txt has the same length as the server copy (11 characters) and a write
        ' time an hour ahead, so it is expected to be skipped and keep its upper-case text.
        File.SetLastWriteTime(Path.Combine(base_path, "current.txt"), Now.AddHours(1))
        ' The INSERT line replaces version=1 with version=2 in main.ini; the other files are
        ' downloaded, and data/maps/ is created for the nested one.
        RunUpdate("INSERT;;;;version=2;main.ini;;;version=1", "top.txt", "data/maps/level.txt", "current.txt")

        Assert.Equal("[PROGRAM]" & vbCrLf & "version=2", File.ReadAllText(Path.Combine(base_path, "main.ini")))
        Assert.Equal("top.txt", File.ReadAllText(Path.Combine(base_path, "top.txt")))
        Assert.Equal("data/maps/level.txt", File.ReadAllText(Path.Combine(base_path, "data", "maps", "level.txt")))
        Assert.Equal("CURRENT.TXT", File.ReadAllText(Path.Combine(base_path, "current.txt")))
        ' Message 12 is the status after a finished update, and the temp folder is expected to be
        ' gone by then.
        Assert.Equal(Text("12"), MainWindow.lblProcessName.Text)
        Assert.False(Directory.Exists(Path.Combine(base_path, "updater_temp")))
    End Sub

    <Fact>
    Public Sub UploadSendsOnlySaveFilesWithAnAllowedExtension()
        Dim folder As String = NewProgramFolder()
        WriteFile(Path.Combine(folder, "saves", "game.sav"), "progress")
        WriteFile(Path.Combine(folder, "saves", "notes.txt"), "notes")
        ' Uploads are switched on; NewProgramFolder limits them to saves and the sav extension, so
        ' only game.sav should reach the server.
        MainWindow.chkUploadAllowed.Checked = True
        Dim server_folder As String = RunUpdate("INSERT;;;;b;none.ini;;;a")

        Assert.Equal("progress", File.ReadAllText(Path.Combine(server_folder, "Files", "saves", "game.sav")))
        Assert.False(File.Exists(Path.Combine(server_folder, "Files", "saves", "notes.txt")))
    End Sub

    <Fact>
    Public Sub UpdateStopLockDownloadsNothing()
        NewProgramFolder()
        ' The UPDATE;;;;STOP line is expected to end the run before any download, with status 10 -
        ' 31.
        RunUpdate("UPDATE;;;;STOP", "top.txt")

        Assert.False(File.Exists(Path.Combine(base_path, "top.txt")))
        Assert.Equal(Text("10") & " - " & Text("31"), MainWindow.lblProcessName.Text)
    End Sub

    <Fact>
    Public Sub PrivateFilesAreFetchedOnlyForTheLoggedInUser()
        NewProgramFolder()
        ' With private entry on, a file named marker + user + "_" + rest is fetched only for the
        ' logged-in user and saved without the prefix (_private_alice_map.txt becomes
        ' alice_map.txt), bob's file is skipped, and files without the marker are fetched as
        ' usual.
        privateentryuse = True
        privateentrymarker = "_private_"
        privateentryuser = "alice"
        privateentrypassword = "stored"
        RunUpdate("INSERT;;;;b;none.ini;;;a", "_private_alice_map.txt", "_private_bob_map.txt", "common.txt")

        Assert.Equal("_private_alice_map.txt", File.ReadAllText(Path.Combine(base_path, "alice_map.txt")))
        Assert.False(File.Exists(Path.Combine(base_path, "bob_map.txt")))
        Assert.True(File.Exists(Path.Combine(base_path, "common.txt")))
    End Sub

    <Fact>
    Public Sub ADownloadUploadOrEditThatFailsEndsTheUpdateWithAnError()
        NewProgramFolder()
        Dim failed As String = Text("10") & " - " & Text("11")
        ' the listing's last word is taken as the name, so "notes.txt" is asked for and isn't there
        RunUpdate("INSERT;;;;b;none.ini;;;a", "my notes.txt")
        Assert.Equal(failed, MainWindow.lblProcessName.Text)

        Dim folder As String = NewProgramFolder()
        ' profile exists in the program folder but not on the server, where RunUpdate only makes
        ' Files/saves, so the upload is expected to fail.
        upload_dirs = {"profile"}
        WriteFile(Path.Combine(folder, "profile", "game.sav"), "progress")
        MainWindow.chkUploadAllowed.Checked = True
        RunUpdate("INSERT;;;;b;none.ini;;;a")
        Assert.Equal(failed, MainWindow.lblProcessName.Text)

        WriteFile(Path.Combine(NewProgramFolder(), "main.ini"), "version=1")
        ' FileShare.Read lets others read main.ini but not open it for writing, so the edit is
        ' expected to fail while this stream stays open.
        Using held_by_main_program As New FileStream(Path.Combine(base_path, "main.ini"), FileMode.Open, FileAccess.ReadWrite, FileShare.Read)
            RunUpdate("INSERT;;;;version=2;main.ini;;;version=1")
        End Using
        Assert.Equal(failed, MainWindow.lblProcessName.Text)
    End Sub

    <Fact>
    Public Sub TheServerListingKeepsSizesOver2GBAndYearFormDates()
        Dim server_folder As String = NewProgramFolder() & "_server"
        WriteFile(Path.Combine(server_folder, "Files", "old.txt"), "old")
        ' A date this far back is expected to appear in the listing in its year form rather than
        ' with a time of day.
        File.SetLastWriteTimeUtc(Path.Combine(server_folder, "Files", "old.txt"), New Date(2020, 10, 5, 12, 0, 0))
        Using big As New FileStream(Path.Combine(server_folder, "Files", "big.dat"), FileMode.Create)
            ' SetLength makes a 3 GiB file (3,221,225,472 bytes), above Int32's 2,147,483,647, so
            ' the size must come back as a 64-bit value.
            big.SetLength(3L * 1024 * 1024 * 1024)
        End Using
        Dim server As Process = StartFtpServer(server_folder)
        Try
            error_flag = False
            getFtpFileList()
        Finally
            server.Kill()
        End Try

        Assert.False(error_flag)
        ' Keyed by file name, so the order of entries in the listing doesn't matter.
        Dim listed As Dictionary(Of String, FTPFileInfo) = FTP_File_List.getFtp_file_list.Cast(Of FTPFileInfo).ToDictionary(Function(entry) entry.getFtp_file_name)
        Assert.Equal(3L * 1024 * 1024 * 1024, listed("big.dat").getFtp_file_size)
        Assert.Equal(New Date(2020, 10, 5, 1, 0, 0), listed("old.txt").getFtp_file_date)
    End Sub

    <Fact>
    Public Sub AnUnreachableServerEndsWithAnErrorAndWritesTheLog()
        Dim folder As String = NewProgramFolder()
        ' The listener only reserves a free port and is stopped again, so a connect to ftp_adress
        ' is refused.
        Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        listener.Start()
        ftp_adress = "127.0.0.1:" & CType(listener.LocalEndpoint, Net.IPEndPoint).Port
        ftp_user = FtpUser
        ftp_password = FtpPassword
        listener.Stop()

        Dim messages As List(Of String) = MessagesDuring(Sub() CallPrivate(MainWindow, "cmdUpdate_Click"))
        Assert.Equal({Text("15")}, messages)
        Assert.Equal(Text("10") & " - " & Text("11"), MainWindow.lblProcessName.Text)
        ' A failed run is expected to leave exactly one file in updater_log.
        Assert.Single(Directory.GetFiles(Path.Combine(folder, "updater_log")))
    End Sub

    <Fact>
    Public Sub InsertEditsGoBeforeAfterOrInsteadOfTheTextInsideTheProgramFolderOnly()
        Dim folder As String = NewProgramFolder()
        WriteFile(Path.Combine(folder, "cfg.ini"), "a=1" & vbCrLf & "b=2")
        WriteFile(folder & "_outside.ini", "a=1")
        Dim edits As New List(Of UpdateProtocol)
        ' Per the cfg.ini assert, INSERT_BEFOR puts the new text before the matched text,
        ' INSERT_AFTER after it, and INSERT in its place, with "\n" written as a line break; the
        ' last edit points outside the program folder through ../ and is expected to leave that
        ' file as it was.
        For Each line As String() In {({"INSERT_BEFOR", "first=0\n", "cfg.ini", "a=1"}), ({"INSERT_AFTER", "\nlast=3", "cfg.ini", "b=2"}),
                                       ({"INSERT", "a=5", "cfg.ini", "a=1"}), ({"INSERT", "a=5", "../" & Path.GetFileName(folder) & "_outside.ini", "a=1"})}
            Dim edit As New UpdateProtocol(line(0))
            edit.setS_source = line(1)
            edit.setT_file_path = line(2)
            edit.setT_source = line(3)
            edits.Add(edit)
        Next

        insertValue(edits.ToArray())

        Assert.Equal("first=0" & vbCrLf & "a=5" & vbCrLf & "b=2" & vbCrLf & "last=3", File.ReadAllText(Path.Combine(folder, "cfg.ini")))
        Assert.Equal("a=1", File.ReadAllText(folder & "_outside.ini"))
    End Sub

End Class

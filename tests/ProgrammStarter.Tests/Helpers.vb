<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the tests share: a fresh program folder as base_path, the shipped english.lng, private
''' members called by name, the FTP stand-in of stubs/ on a free port, and message boxes that
''' are closed and recorded instead of waiting for a click.
''' </summary>
Module Helpers
    ''' <summary>
    ''' Passed to the server script on its command line and copied into ftp_user and ftp_password by
    ''' StartFtpServer, so the server and the program log in with the same pair.
    ''' </summary>
    Public Const FtpUser As String = "updater"
    Public Const FtpPassword As String = "secret"

    ''' <summary>
    ''' Each call makes a new GUID-named temp folder and resets the shared globals that an earlier
    ''' test may have changed; tests run one at a time, so these globals are never touched by two
    ''' tests at once.
    ''' </summary>
    Public Function NewProgramFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "ps_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        GlobalVariable.base_path = folder
        GlobalVariable.update_temp_path = "updater_temp"
        GlobalVariable.upload_dirs = {"saves"}
        GlobalVariable.upload_filestype = {"sav"}
        GlobalVariable.upload_files = Nothing
        GlobalVariable.privateentryuse = False
        GlobalVariable.run_update_flag = False
        ' The checkbox lives on the shared default form, so an upload switched on by one test
        ' would otherwise also run in the next.
        MainWindow.chkUploadAllowed.Checked = False
        ' The language file comes from the test output folder, not the new program folder, so
        ' Text(key) works before a test writes any files of its own.
        GlobalVariable.Localization.setFilePath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "updater_i18n", "english.lng")
        GlobalVariable.Localization.readData()
        GlobalVariable.Localization.setParsedByKeyValue = StringParser.splitStringByKeyValue(GlobalVariable.Localization.getOutputData, vbCrLf)
        Return folder
    End Function

    ''' <summary>The default instance that the program's modules work on.</summary>
    Public ReadOnly Property MainWindow As MainForm
        Get
            Return Global.ProgrammStarter.My.MyProject.Forms.MainForm
        End Get
    End Property

    ''' <summary>
    ''' Tests compare labels and captions with this lookup, so they hold whatever the language file
    ''' says; a missing key gives what getConfigValueByKey returns for it.
    ''' </summary>
    Public Function Text(ByVal key As String) As String
        Return StringParser.getConfigValueByKey(GlobalVariable.Localization.getParsedByKeyValue, key)
    End Function

    Public Sub WriteFile(ByVal file_path As String, ByVal content As String)
        Directory.CreateDirectory(Path.GetDirectoryName(file_path))
        File.WriteAllText(file_path, content)
    End Sub

    ''' <summary>
    ''' Finds a parameterless instance method of any visibility and calls it with no arguments; the
    ''' handlers called this way take none.
    ''' </summary>
    Public Function CallPrivate(ByVal target As Object, ByVal name As String) As Object
        Return target.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).Invoke(target, Nothing)
    End Function

    ''' <summary>Runs action; every message box it opens is closed (no "Yes") and its caption kept.</summary>
    Public Function MessagesDuring(ByVal action As Action) As List(Of String)
        Dim texts As New List(Of String)
        ' A WinForms Timer ticks through the message loop, and a modal box keeps pumping messages
        ' while it waits, so the tick handler runs even while action is blocked inside MsgBox.
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   ' ToList copies the collection first, because closing a form
                                   ' changes Application.OpenForms while the loop is still walking
                                   ' it.
                                   For Each open_form As Form In Application.OpenForms.Cast(Of Form).ToList()
                                       If open_form.GetType().Name.Contains("MessageBox") Then
                                           texts.Add(open_form.Text)
                                           open_form.Close()
                                       End If
                                   Next
                               End Sub
        timer.Start()
        Try
            action()
        Finally
            ' Stopped in Finally so a throwing action can't leave the timer closing boxes during
            ' later tests.
            timer.Stop()
        End Try
        Return texts
    End Function

    ''' <summary>The FTP stand-in serving server_folder; its address is set as config.ini's ftpadress.</summary>
    Public Function StartFtpServer(ByVal server_folder As String) As Process
        ' Port 0 lets the system choose a free port; the listener is stopped at once so the Python
        ' server can bind the same port.
        Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, Net.IPEndPoint).Port
        listener.Stop()
        Dim root As String = AppDomain.CurrentDomain.BaseDirectory
        ' Walks up from the test output folder until a folder holding stubs/ftp_server.py is
        ' found; TrimEnd removes a trailing slash so that GetDirectoryName moves up one level.
        Do Until File.Exists(Path.Combine(root, "stubs", "ftp_server.py"))
            root = Path.GetDirectoryName(root.TrimEnd("/"c))
        Loop
        Dim server As Process = Process.Start(New ProcessStartInfo("/usr/bin/python3", String.Format("""{0}"" ""{1}"" {2} {3} {4}", Path.Combine(root, "stubs", "ftp_server.py"), server_folder, port, FtpUser, FtpPassword)) With {.UseShellExecute = False})
        ' Tries a TCP connect up to 100 times, 100 ms apart (about 10 s), and stops at the first
        ' success; if no connect succeeds, the loop just ends and the address is set anyway.
        For i As Integer = 1 To 100
            Try
                Using client As New Net.Sockets.TcpClient("127.0.0.1", port)
                End Using
                Exit For
            Catch ex As Net.Sockets.SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
        GlobalVariable.ftp_adress = "127.0.0.1:" & port
        GlobalVariable.ftp_user = FtpUser
        GlobalVariable.ftp_password = FtpPassword
        Return server
    End Function
End Module

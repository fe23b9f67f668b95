Option Explicit On
''' <summary>
''' Holds the server address, login, and one online/offline file pair used by the upload and
''' download calls. ftpGetFiles fills the file list that getIndexForFtpFileInfo searches.
''' </summary>
Public Class FTP

    'Eigenschaften:

    Private ftp_adress As String
    Private ftp_user As String
    Private ftp_password As String
    Private ftp_file_list() As FTPFileInfo
    Private ftp_online_file As String
    Private ftp_offline_file As String
    Private upload As Boolean

    'Konstruktoren:

    Sub New(ByVal ftp_adress As String, ByVal ftp_user As String, ByVal ftp_password As String, ByVal ftp_online_file As String, ByVal ftp_offline_file As String, Optional ByVal upload As Boolean = False)
        Me.ftp_adress = ftp_adress
        Me.ftp_user = ftp_user
        Me.ftp_password = ftp_password
        Me.ftp_online_file = ftp_online_file
        Me.ftp_offline_file = ftp_offline_file
        Me.upload = upload
    End Sub

    'Properties:

    Public ReadOnly Property getFtp_adress() As String
        Get
            Return ftp_adress
        End Get
    End Property
    Public WriteOnly Property setFtp_adress() As String
        Set(ByVal Value As String)
            ftp_adress = Value
        End Set
    End Property
    Public ReadOnly Property getFtp_user() As String
        Get
            Return ftp_user
        End Get
    End Property
    Public WriteOnly Property setFtp_user() As String
        Set(ByVal Value As String)
            ftp_user = Value
        End Set
    End Property
    Public ReadOnly Property getFtp_password() As String
        Get
            Return ftp_password
        End Get
    End Property
    Public WriteOnly Property setFtp_password() As String
        Set(ByVal Value As String)
            ftp_password = Value
        End Set
    End Property
    Public ReadOnly Property getFtp_file_list() As Array
        Get
            Return ftp_file_list
        End Get

    End Property
    ''' <summary>
    ''' Any array that is not FTPFileInfo() throws InvalidCastException here.
    ''' </summary>
    Public WriteOnly Property setFtp_file_list() As Array
        Set(ByVal Value As Array)
            ftp_file_list = CType(Value, FTPFileInfo())
        End Set
    End Property
    Public ReadOnly Property getFtp_online_file() As String
        Get
            Return ftp_online_file
        End Get
    End Property
    Public WriteOnly Property setFtp_online_file() As String
        Set(ByVal Value As String)
            ftp_online_file = Value
        End Set
    End Property
    Public ReadOnly Property getFtp_offline_file() As String
        Get
            Return ftp_offline_file
        End Get
    End Property
    Public WriteOnly Property setFtp_offline_file() As String
        Set(ByVal Value As String)
            ftp_offline_file = Value
        End Set
    End Property
    Public ReadOnly Property getUpload() As String
        Get
            ' Yields "True" or "False". setUpload accepts those or numeric text, and other text
            ' throws InvalidCastException.
            Return CStr(upload)
        End Get
    End Property
    Public WriteOnly Property setUpload() As String
        Set(ByVal Value As String)
            upload = CBool(Value)
        End Set
    End Property

    'Funktionen & Methoden:

    'Gibt das Array element zurück, welches mit der Datei file_name geht. Ist der rückgabewert -1, dann wurde kein Element gefunden
    Public Function getIndexForFtpFileInfo(ByVal file_name As String) As Long
        ' Returns the index of the first entry whose name equals file_name. Returns -1 when no
        ' list has been set or no entry matches.
        If IsArray(ftp_file_list) Then
            Dim i As Long
            getIndexForFtpFileInfo = -1
            For i = 0 To ftp_file_list.Length - 1
                If Not ftp_file_list(i) Is Nothing AndAlso ftp_file_list(i).getFtp_file_name = file_name Then
                    getIndexForFtpFileInfo = i
                    Exit For
                End If
            Next
        Else
            getIndexForFtpFileInfo = -1
        End If
    End Function

    'SUB- Upload file
    Public Function ftpUpload() As Boolean
        Try
            ' Backslashes in the online path become "/" for the URL. Failures are logged as 046,
            ' set error_flag and return False.
            My.Computer.Network.UploadFile(getFtp_offline_file, "ftp://" & getFtp_adress & "/" & Replace(getFtp_online_file, "\", "/"), getFtp_user, getFtp_password)
            Return True
        Catch ex As Exception
            'log erstellen!
            error_flag = True
            ProgramLog.addMessage("046 - Modul Upload. FEHLER! Globaler Fehler im Modul ftpUpload! Datei: '" & getFtp_offline_file & "'")
        End Try
    End Function

    'SUB- Upload file
    Public Function ftpUploadWeb() As Boolean
        Dim stream As System.IO.Stream = Nothing
        Dim ftpstream As System.IO.FileStream = Nothing
        Dim ftpresponse As System.Net.FtpWebResponse = Nothing
        Try
            'Transfer of the Data
            Dim ftpRequest As System.Net.FtpWebRequest
            ftpRequest = CType(System.Net.FtpWebRequest.Create("ftp://" & getFtp_adress & "/" & Replace(getFtp_online_file, "\", "/")), System.Net.FtpWebRequest)
            ftpRequest.Method = System.Net.WebRequestMethods.Ftp.UploadFile
            ftpRequest.Credentials = New System.Net.NetworkCredential(getFtp_user, getFtp_password)
            ' Nothing as proxy sends the request directly instead of through the system proxy.
            ftpRequest.Proxy = Nothing
            ftpRequest.UsePassive = True
            ' Binary mode transfers the bytes unchanged.
            ftpRequest.UseBinary = True
            stream = ftpRequest.GetRequestStream()
            ftpstream = System.IO.File.Open(getFtp_offline_file, System.IO.FileMode.Open)
            ' A VB upper bound of 1024 gives a 1025-byte buffer.
            Dim buffer(1024) As Byte
            Dim dataLength As Integer
            While True
                dataLength = ftpstream.Read(buffer, 0, buffer.Length)
                If dataLength = 0 Then Exit While
                stream.Write(buffer, 0, dataLength)
            End While
            ' The request stream must be closed before GetResponse, or the upload is not
            ' completed.
            stream.Close()
            ftpresponse = CType(ftpRequest.GetResponse(), System.Net.FtpWebResponse)
            Return True
        Catch ex As Exception
            error_flag = True
            ProgramLog.addMessage("048 - Modul Upload (WEB). FEHLER! Globaler Fehler im Modul ftpUploadWeb! Datei: '" & getFtp_offline_file & "'")
        Finally
            ' Closes whatever was opened. Each object may still be Nothing if the failure came
            ' earlier.
            If Not ftpresponse Is Nothing Then
                ftpresponse.Close()
            End If
            If Not ftpstream Is Nothing Then
                ftpstream.Close()
            End If
            If Not stream Is Nothing Then
                stream.Close()
            End If
        End Try
    End Function

    'Function- Download file
    Public Function ftpDownload() As Boolean
        Try
            ' The online path goes into the URL unchanged here, so it must already use "/". A file
            ' left at the local path by an earlier run is replaced.
            My.Computer.Network.DownloadFile("ftp://" & getFtp_adress & "/" & getFtp_online_file, getFtp_offline_file, getFtp_user, getFtp_password, False, 100000, True)
            Return True
        Catch ex As Exception
            'log erstellen!
            ' A failed transfer sets error_flag and leaves no partial local file.
            If isFileExist(getFtp_offline_file) Then System.IO.File.Delete(getFtp_offline_file)
            error_flag = True
            ProgramLog.addMessage("045 - Modul Download. FEHLER! Globaler Fehler im Modul ftpDownload! Datei: '" & getFtp_offline_file & "'")
        End Try
    End Function

    'Function- Download file
    Public Function ftpDownloadWeb() As Boolean
        Try
            Dim ftpRequest As System.Net.FtpWebRequest = CType(System.Net.WebRequest.Create("ftp://" & getFtp_adress & "/" & getFtp_online_file), System.Net.FtpWebRequest)
            ftpRequest.Credentials = New System.Net.NetworkCredential(getFtp_user, getFtp_password)
            ' The control connection is closed after this single transfer.
            ftpRequest.KeepAlive = False
            ftpRequest.UsePassive = True
            ftpRequest.UseBinary = True
            ftpRequest.Proxy = Nothing
            ftpRequest.Method = System.Net.WebRequestMethods.Ftp.DownloadFile
            Using ftpResponse As System.Net.FtpWebResponse = CType(ftpRequest.GetResponse(), System.Net.FtpWebResponse)
                Using sm As System.IO.Stream = ftpResponse.GetResponseStream()
                    ' FileMode.Create overwrites an existing local file. A failed transfer deletes
                    ' it below.
                    Using fs As New System.IO.FileStream(getFtp_offline_file, System.IO.FileMode.Create)
                        ' Upper bound 2047 gives a 2048-byte buffer. The final pass writes 0
                        ' bytes, which changes nothing.
                        Dim buffer(2047) As Byte
                        Dim readCount As Integer = 0
                        Do
                            readCount = sm.Read(buffer, 0, buffer.Length)
                            fs.Write(buffer, 0, readCount)
                        Loop While Not readCount = 0
                        sm.Close()
                        fs.Flush()
                        fs.Close()
                    End Using
                    sm.Close()
                End Using
                ftpResponse.Close()
            End Using
            Return True
        Catch ex As Exception
            If isFileExist(getFtp_offline_file) Then System.IO.File.Delete(getFtp_offline_file)
            error_flag = True
            ProgramLog.addMessage("047 - Modul Download (WEB). FEHLER! Globaler Fehler im Modul ftpDownloadWeb! Datei: '" & getFtp_offline_file & "'")
        End Try
    End Function

    'Funktion- Läd eine text datei vom FTP server in das Programmverzeichnis
    'Rückgebe erfolgreich=true sonst false
    Public Function ftpGetFiles() As Boolean
        Dim newFtpFileInfo As FTPFileInfo
        Dim arr_element_ftp As Long = 0
        ' Slot 0 stays Nothing because ftpGetOnlyFiles appends after it with ReDim Preserve
        ' file_array(file_array.Length). The Nothing check in the loop skips it.
        Dim file_array(0) As String
        ' If no entry passes the filter, the stored list is one Nothing element, not an empty
        ' array.
        Dim file_array_ftp(0) As FTPFileInfo
        Dim file_list() As String
        Dim actual_file_element As String = Nothing

        'Liste abrufen
        ftpGetOnlyFiles(file_array, "ftp://" & getFtp_adress, "", getFtp_user, getFtp_password)

        'Abfrage
        If IsArray(file_array) Then
            For Each dateiname As String In file_array
                'Abfrage 1
                If dateiname <> Nothing Then
                    'Tokens ermitteln
                    file_list = Split(dateiname, " ")
                    'Abfrage 2
                    If IsArray(file_list) Then
                        ' The token indexes used below (4 = size, 5 to 7 = date, 8 = subdir) rely
                        ' on the tokens after this call.
                        DataConverter.killEmptyArrayTokens(file_list)
                        'Funktion: FTPFileInfo Klasse aufbauen
                        newFtpFileInfo = New FTPFileInfo(file_list(file_list.GetUpperBound(0)))
                        ' Only the last space-separated token is the name. It is lowercased and
                        ' trimmed for the case-insensitive marker tests, while the FTPFileInfo
                        ' keeps the original case.
                        actual_file_element = LCase(Trim(file_list(file_list.GetUpperBound(0))))
                        'Private DatenUploadabfrage
                        'Abfrage: Wurde der String 'file_marker' und 'file_user' in der aktuellen Zeile gefunden?
                        '         Wurde der Ftp-Zugangs Benutzername im Optionsdialog eingetragen (nicht leer)?
                        '         Wurde das Ftp-Zugangs Passwort im Optionsdialog eingetragen (nicht leer)?
                        '         True. Verwende die 'privat' gekennzeichneten Dateien == Ja)
                        '         False.Verwende die 'privat' gekennzeichneten Dateien == Nein)
                        '         'File Marker' und 'file_user' wurde nicht gefunden == entweder
                        '                                                               1. keine 'privat'-Datei, oder
                        '                                                               2. eine 'Private'-Datei, aber privat sollen nicht verwendet und uploaded werden (gleiches Ergebnis) 
                        If ((InStr(actual_file_element, LCase(privateentrymarker)) > 0 And InStr(actual_file_element, LCase(privateentryuser)) > 0 And privateentryuser <> Nothing And privateentrypassword <> Nothing And privateentryuse) Or (InStr(actual_file_element, LCase(privateentrymarker)) = 0) Or Not privateentryuse) Then
                            'Datei zu Inhalt File Transfer aufnehmen
                            ReDim Preserve file_array_ftp(arr_element_ftp)
                            ' Reached only if the private filter is off, or the name lacks the
                            ' marker, or the name holds both marker and user and user and password
                            ' are set.
                            file_array_ftp(arr_element_ftp) = newFtpFileInfo
                            'Größe ermitteln
                            file_array_ftp(arr_element_ftp).setFtp_file_size = CLng(file_list(4))
                            'Layout 1: <permission><user?><user-group?><filesize><day><month><time><filename>
                            'Layout 2: <permission><user?><user-group?><filesize><day><month><year><filename>
                            If file_list.Length = 10 Then
                                ' With the subdir token inserted by ftpGetOnlyFiles, a line splits
                                ' into 10 tokens. These are permission, links, user, group, size,
                                ' two date parts, time or year, subdir and name. Any other count
                                ' leaves the date at construction time and the subdir Nothing.
                                ' The English month names are read the same under any culture.
                                If InStr(file_list(7), ":") Then
                                    ' A time instead of a year means the last six months: the
                                    ' current year, or the one before for a date still ahead, and
                                    ' seconds 00. For example, tokens "Mar", "5", "12:30" give
                                    ' "Mar/5/<this year> 12:30:00".
                                    file_array_ftp(arr_element_ftp).setFtp_file_date = Date.Parse(file_list(5) & "/" & file_list(6) & "/" & Now.Year & " " & file_list(7) & ":00", Globalization.CultureInfo.InvariantCulture)
                                    If file_array_ftp(arr_element_ftp).getFtp_file_date > Now.AddDays(1) Then file_array_ftp(arr_element_ftp).setFtp_file_date = file_array_ftp(arr_element_ftp).getFtp_file_date.AddYears(-1)
                                Else
                                    ' The year form carries no time, so a fixed 01:00:00 AM is
                                    ' used.
                                    file_array_ftp(arr_element_ftp).setFtp_file_date = Date.Parse(file_list(5) & "/" & file_list(6) & "/" & file_list(7) & " 01:00:00 AM", Globalization.CultureInfo.InvariantCulture)
                                End If
                                ' "none" is the placeholder ftpGetOnlyFiles inserts for root-level
                                ' files, so those keep subdir Nothing.
                                If file_list(8) <> "none" Then
                                    file_array_ftp(arr_element_ftp).setFtp_file_subdir = file_list(8)
                                End If
                            End If
                            ' The index advances only for kept entries, so each ReDim Preserve
                            ' grows the array by exactly one.
                            arr_element_ftp += 1
                            updateProgressBar()
                        End If
                    End If
                End If
            Next
        End If

        'FTP-Array zurückgeben
        setFtp_file_list = file_array_ftp
    End Function

    'Gibt eine Liste aller Dateien aus
    'MODUL REKURSIV: ruft sich selber auf sobald ein Ordner gefunden wurde: 
    Public Function ftpGetOnlyFiles(ByRef file_array() As String, ByVal ftp_adress As String, ByVal ftp_sub_dir As String, ByVal ftp_user As String, ByVal ftp_password As String) As Boolean
        ' In VB a String equals Nothing when empty, so an empty address, user or password lists
        ' nothing and leaves file_array unchanged.
        If ftp_adress <> Nothing And ftp_user <> Nothing And ftp_password <> Nothing Then
            Dim wholeFileList() As String
            ' ftpGetFilesList yields Nothing when the listing fails, and IsArray then skips the
            ' loop.
            wholeFileList = CType(ftpGetFilesList(ftp_adress, ftp_user, ftp_password), String())
            If IsArray(wholeFileList) Then
                For Each fileentry As String In wholeFileList
                    If fileentry <> Nothing Then
                        'Der eigentliche Teil der Funktion: die Suche nach Order-> Rekursiv
                        Dim partline As String() = Split(fileentry, " ")
                        If IsArray(partline) Then
                            DataConverter.killEmptyArrayTokens(partline)
                            ' A directory is an entry with a "d" in the permission token, whatever
                            ' size the server gives it. Entries of size 0 without "d", and lines
                            ' of fewer than five tokens such as a "total" header, are dropped.
                            If partline.Length > 4 AndAlso InStr(partline(0), "d") > 0 Then
                                ' The child URL is parent URL plus name plus "/", so the URL
                                ' passed in must end in "/". The subdir path grows as "" then "a"
                                ' then "a/b".
                                ftpGetOnlyFiles(file_array, ftp_adress & partline(partline.GetUpperBound(0)) & "/", ftp_sub_dir & IIf(ftp_sub_dir <> Nothing, "/", "") & partline(partline.GetUpperBound(0)), ftp_user, ftp_password)
                            ElseIf partline.Length > 4 AndAlso CLng(partline(4)) > 0 Then
                                ' Files below a folder matched in upload_dirs are not listed. Root
                                ' files are always listed because checkForUploadDir returns False
                                ' for an empty subdir.
                                If checkForUploadDir(upload_dirs, ftp_sub_dir) = False Then
                                    'Array vergrößern
                                    ReDim Preserve file_array(file_array.Length)
                                    'Array füllen
                                    If ftp_sub_dir <> Nothing Then
                                        ' The subdir is spliced in as its own token before the
                                        ' name. For example, "... 12:30 name" becomes "... 12:30
                                        ' a/b name".
                                        file_array(file_array.Length - 1) = Left(fileentry, InStrRev(fileentry, " ")) & ftp_sub_dir & " " & Right(fileentry, fileentry.Length - InStrRev(fileentry, " "))
                                    Else
                                        ' Root files get "none" in that slot so the token count
                                        ' stays the same.
                                        file_array(file_array.Length - 1) = Left(fileentry, InStrRev(fileentry, " ")) & "none " & Right(fileentry, fileentry.Length - InStrRev(fileentry, " "))
                                    End If
                                End If
                            End If
                        End If
                        'Progress Status Bar updaten
                        updateProgressBar()
                    End If
                Next
            End If
        End If
    End Function

    'Gibt eine Liste aller Dateien aus
    Public Function ftpGetFilesList(ByVal ftp_adress As String, ByVal ftp_user As String, ByVal ftp_password As String) As Array
        Dim ftpRequest As System.Net.FtpWebRequest
        Dim ftpStreamReader As System.IO.StreamReader
        Dim ftpResponse As System.Net.FtpWebResponse
        Dim arr_element_ftp As Long = 0
        Dim file_buffer As String = Nothing
        Dim file_array_ftp(0) As String

        ' Any failure is logged and the function ends without Return, so the caller gets Nothing.
        ' An empty listing gives one Nothing element.
        Try
            ftpRequest = CType(System.Net.FtpWebRequest.Create(ftp_adress), System.Net.FtpWebRequest)
            ftpRequest.Method = System.Net.WebRequestMethods.Ftp.ListDirectoryDetails
            ftpRequest.Credentials = New System.Net.NetworkCredential(ftp_user, ftp_password)
            ftpResponse = CType(ftpRequest.GetResponse(), System.Net.FtpWebResponse)
            ftpStreamReader = New System.IO.StreamReader(ftpResponse.GetResponseStream())
            Using ftpStreamReader
                If Not ftpStreamReader.EndOfStream Then
                    While Not (ftpStreamReader.EndOfStream)
                        'Get file
                        file_buffer = ftpStreamReader.ReadLine
                        'Datei zu Inhalt File Transfer aufnehmen
                        ReDim Preserve file_array_ftp(arr_element_ftp)
                        file_array_ftp(arr_element_ftp) = file_buffer
                        arr_element_ftp += 1
                    End While
                End If
            End Using
            Return file_array_ftp
        Catch
            'log erstellen!
            ProgramLog.addMessage("047 - Modul FTP Get File List. FEHLER! Globaler Fehler im Modul FTP Get File List!")
        End Try
    End Function

    'Gibt zurück, ob der Ordner sub_dir in Array upload_dir existiert
    Private Function checkForUploadDir(ByVal upload_dir As Array, ByVal sub_dir As String)
        Dim actual_element As String = Nothing, actual_subdir As String = Nothing
        checkForUploadDir = False
        ' The match is a substring test after turning "\" into "/". An upload_dir entry "a\b\c"
        ' matches sub_dir "a/b" and also "b".
        If IsArray(upload_dir) And sub_dir <> Nothing Then
            For Each actual_element In upload_dir
                actual_subdir = Replace(actual_element, "\", "/")
                If InStr(actual_subdir, sub_dir) > 0 Then
                    Return True
                End If
            Next
        End If
    End Function

End Class

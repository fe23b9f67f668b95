''' <summary>
''' Checks LoginForm's OK handler against a users table written straight into Private_Entry, and
''' that an encrypted users list written by DataIO reads back as the same pairs. The first test sets
''' privateentryuser and privateentrypassword to known values before clicking, so a rejected login
''' can be seen to leave them unchanged.
''' </summary>
Public Class LoginTests

    <Fact>
    Public Sub OkLogsInOnlyWithTheStoredPassword()
        NewProgramFolder()
        Private_Entry.setParsedByKeyValue = splitStringByKeyValue("[USERS]" & vbCrLf & "alice=" & LCase(getMD5Web("secret")), vbCrLf)
        privateentryuser = Nothing
        privateentrypassword = "stale"
        Dim login As New LoginForm
        login.Show()
        login.txtUsername.Text = "alice"
        login.txtPassword.Text = "wrong"

        ' "wrong" hashes to a different MD5 than the stored one, so the handler shows one box
        ' titled with the form's caption and returns before closing the form.
        Dim messages As List(Of String) = MessagesDuring(Sub() CallPrivate(login, "cmdOK_Click"))
        Assert.Equal({login.Text}, messages)
        Assert.Null(privateentryuser)
        Assert.Equal("stale", privateentrypassword)
        Assert.True(login.Visible)

        login.txtPassword.Text = "secret"
        CallPrivate(login, "cmdOK_Click")
        Assert.Equal("alice", privateentryuser)
        Assert.Equal(LCase(getMD5Web("secret")), privateentrypassword)
        ' The form was opened with Show, so Me.Close on success also disposes it, which IsDisposed
        ' reflects.
        Assert.True(login.IsDisposed)
    End Sub

    <Fact>
    Public Sub EncryptedDbIniCopyReadsBackAsTheSameUsers()
        Dim folder As String = NewProgramFolder()
        Dim copy As New DataIO()
        copy.setFilePath = base_path & "\updater_options\db_crypt.ini"
        copy.setOutputData = getEncodeString("[USERS]" & vbCrLf & "alice=abc" & vbCrLf & "bob=def", db_encrypt_pw)
        Directory.CreateDirectory(Path.Combine(folder, "updater_options"))
        copy.writeData()

        Dim read As New DataIO()
        read.setFilePath = copy.getFilePath
        read.readData()
        ' InStr returning 0 shows the header never appears as plain text in the file, so the data
        ' must be decoded with db_encrypt_pw before it is split.
        Assert.Equal(0, InStr(read.getOutputData, "[USERS]"))
        Dim users As Array = splitStringByKeyValue(getDecodeString(read.getOutputData, db_encrypt_pw), vbCrLf)
        Assert.Equal("abc", getConfigValueByKey(users, "alice"))
        Assert.Equal("def", getConfigValueByKey(users, "bob"))
    End Sub

End Class

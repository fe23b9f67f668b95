Public Class LoginForm

    ''' <summary>
    ''' db.ini holds each user with the MD5 of the password. On a match the typed user and the
    ''' stored value become the private entry login, as if config.ini had held them, and the
    ''' countdown starts as after a successful check in MainForm_Load.
    ''' </summary>
    Private Sub cmdOK_Click() Handles cmdOK.Click
        Dim stored_value As String = getConfigValueByKey(Private_Entry.getParsedByKeyValue, txtUsername.Text)

        If txtUsername.Text = Nothing Or txtPassword.Text = Nothing Or stored_value = Nothing Or Not LCase(stored_value) = LCase(getMD5Web(txtPassword.Text)) Then
            MsgBox(getConfigValueByKey(Localization.getParsedByKeyValue, "10") & ":" & vbCrLf & vbCrLf & _
                   "  • " & lblUsername.Text & " / " & lblPassword.Text, MsgBoxStyle.Critical, Me.Text)
            Exit Sub
        End If

        privateentryuser = txtUsername.Text
        privateentrypassword = stored_value
        Me.Close()
        If automatic_programmstart Or automatic_update Or automatic_upload Then
            MainForm.timerControler.Enabled = True
        End If
    End Sub

    Private Sub cmdCancel_Click() Handles cmdCancel.Click
        Me.Close()
    End Sub

End Class

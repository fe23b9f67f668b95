''' <summary>Program start, close and the countdown: the branches that don't end the process.</summary>
Public Class ProgramTests

    <Fact>
    Public Sub ProgramStartWithAMissingExeShowsItsStatus()
        program_base_exe = Path.Combine(NewProgramFolder(), "missing.exe")
        ' The exe doesn't exist, so the status label is expected to join message 10 and message 33
        ' with " - ".
        CallPrivate(MainWindow, "cmdProgramStart_Click")

        Assert.Equal(Text("10") & " - " & Text("33"), MainWindow.lblProcessName.Text)
    End Sub

    <Fact>
    Public Sub ClosingDuringAnUpdateAsksFirst()
        NewProgramFolder()
        run_update_flag = True
        ' The flag is cleared right after the call, so a later test that closes the form isn't
        ' asked too.
        Dim messages As List(Of String) = MessagesDuring(Sub() CallPrivate(MainWindow, "MainForm_ClosingByButton"))
        run_update_flag = False

        Assert.Equal({Text("15")}, messages)
    End Sub

    <Fact>
    Public Sub CountdownAnnouncesTheUpdateThenTheProgramStart()
        NewProgramFolder()
        automatic_update = True
        automatic_programmstart = True
        update_completed_flag = False
        ' From 10000 each tick is expected to count one second down: 9 with the update notice
        ' (26), then, once update_completed_flag is set, 8 with the program-start notice (27).
        current_systemtimer = 10000
        Try
            CallPrivate(MainWindow, "timerControler_Tick")
            Assert.Equal(String.Format(Text("26"), 9), MainWindow.lblItems.Text)
            update_completed_flag = True
            CallPrivate(MainWindow, "timerControler_Tick")
            Assert.Equal(String.Format(Text("27"), 8), MainWindow.lblItems.Text)
        Finally
            automatic_update = False
            automatic_programmstart = False
        End Try
    End Sub

End Class

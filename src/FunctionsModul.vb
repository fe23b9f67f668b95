Module FunctionsModul

    ''' <summary>
    ''' Prüfung auf vorherigen Instanzstart dieses Programms
    ''' </summary>
    Public Function App_PrevInstance() As Boolean
        'Prüfen ob der Anwendung bereits gestartet ist:
        If UBound(Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName)) > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

End Module

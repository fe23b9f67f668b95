' Collects timestamped messages in one in-memory string and writes the whole buffer to a log file
' in a single step. addMessage appends each message on its own line, and writeLogFile saves the
' result in an updater_log folder below base_path, creating that folder first when needed.
Option Explicit On
Imports System.IO
Imports System.Text
Public Class LogFile

    'Eigenschaften:

    Private log_msg As String

    'Konstruktoren:

    Sub New()
        log_msg = Nothing
    End Sub

    'Properties:

    Public ReadOnly Property getLog_msg() As String
        Get
            Return log_msg
        End Get
    End Property
    Public WriteOnly Property setLog_msg() As String
        Set(ByVal Value As String)
            log_msg = Value
        End Set
    End Property

    'Funktionen & Methoden:

    Public Sub addMessage(ByVal value As String)
        Dim buffer As String = getLog_msg
        ' A string compared with Nothing is compared as if it were empty, so the first message
        ' gets no leading line break.
        If buffer <> Nothing Then
            buffer &= vbCrLf
        End If
        ' A message "done" added at 9:05:03 is stored as "[09:05:03] - done".
        buffer &= "[" & Format(Now.Hour, "00") & ":" & Format(Now.Minute, "00") & ":" & Format(Now.Second, "00") & "] - " & value
        setLog_msg = buffer
    End Sub

    Public Sub writeLogFile()
        Dim fileStream As FileStream
        Dim filename As String = base_path & "\updater_log\"
        Dim streamwriter As StreamWriter

        Try
            If Not FileSystem.isDirExist(filename) Then
                If Not FileSystem.makeDirectory(filename) Then
                    Return
                End If
            End If
            ' Two writes within the same minute produce the same file name, and FileMode.Create
            ' then replaces the earlier file.
            filename = filename & "logfile_" & Format(Now.Year, "0000") & Format(Now.Month, "00") & Format(Now.Day, "00") & "_" & Format(Now.Hour, "00") & Format(Now.Minute, "00") & ".log"
            fileStream = New FileStream(filename, FileMode.Create, FileAccess.Write, FileShare.Read)
            streamwriter = New StreamWriter(fileStream, System.Text.Encoding.GetEncoding(1252))
            streamwriter.Write(getLog_msg)
            streamwriter.Close()
            fileStream.Close()
        Catch ex As Exception
        End Try
    End Sub
End Class

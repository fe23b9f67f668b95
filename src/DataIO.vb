' Holds a primary path, a secondary path and a text buffer, and moves text between the buffer and
' disk as Windows-1252. readData fills the buffer from the primary path, or from the secondary
' path if the primary cannot be opened. writeData writes the buffer out with the same fallback.
' copyFile copies primary to secondary, and deleteFile removes the secondary. Both paths must be
' set before any I/O call; failures are logged to GlobalVariable.ProgramLog rather than thrown.
Imports System.IO
Imports System.Text
Imports ProgrammStarter.FileSystem
Public Class DataIO
    Private file_path As String
    Private new_path As String
    Private output_data As String
    ''' <summary>
    ''' Parsed results are only stored and handed back here; no method in this class fills them.
    ''' </summary>
    Private parsed_data() As String
    Private parsed_key_value(,) As String
    Public Sub New()
        file_path = Nothing
        new_path = Nothing
        output_data = Nothing
        parsed_data = Nothing
        parsed_key_value = Nothing
    End Sub

#Region " ReadOnly Properties "
    Public ReadOnly Property getFilePath() As String
        Get
            Return file_path
        End Get
    End Property

    Public ReadOnly Property getNewPath() As String
        Get
            Return new_path
        End Get
    End Property

    Public ReadOnly Property getOutputData() As String
        Get
            Return output_data
        End Get
    End Property

    Public ReadOnly Property getParsedData() As Array
        Get
            Return parsed_data
        End Get
    End Property

    Public ReadOnly Property getParsedByKeyValue() As Array
        Get
            Return parsed_key_value
        End Get
    End Property
#End Region

#Region " WriteOnly Properties "
    Public WriteOnly Property setFilePath() As String
        Set(ByVal value As String)
            file_path = value
        End Set
    End Property

    Public WriteOnly Property setNewPath() As String
        Set(ByVal value As String)
            new_path = value
        End Set
    End Property

    Public WriteOnly Property setOutputData() As String
        Set(ByVal value As String)
            output_data = value
        End Set
    End Property

    ''' <summary>
    ''' VB's &amp;= treats a Nothing buffer as an empty string, so appending works before any set or
    ''' read.
    ''' </summary>
    Public WriteOnly Property appendOutputData() As String
        Set(ByVal value As String)
            output_data &= value
        End Set
    End Property

    Public WriteOnly Property setParsedData() As Array
        Set(ByVal value As Array)
            parsed_data = value
        End Set
    End Property

    Public WriteOnly Property setParsedByKeyValue() As Array
        Set(ByVal value As Array)
            parsed_key_value = value
        End Set
    End Property
#End Region

#Region " I/O Data-Operations "
    Public Sub readData()
        ' isFileExist checks only file_path, so the new_path fallback below is reached only when
        ' file_path passes that check but cannot be opened.
        If isFileExist(file_path) = False Then
            setOutputData = Nothing
        Else
            Dim fstream As FileStream = Nothing
            Try
                fstream = New FileStream(file_path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            Catch ex As Exception
                Try
                    fstream = New FileStream(new_path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                Catch ex2 As Exception
                    setOutputData = Nothing
                    Return
                End Try
            End Try
            ' The True flag lets a byte order mark override code page 1252 for reading.
            Dim sreader As New StreamReader(fstream, Encoding.GetEncoding(1252), True)
            Dim odata As String = Nothing
            Dim sline As String
            While sreader.Peek <> -1
                sline = sreader.ReadLine
                ' Every line is rejoined with CRLF whatever its original ending, so "a\nb" becomes
                ' "a\r\nb\r\n" before the trim.
                odata &= sline & vbNewLine
            End While
            sreader.Close()
            fstream.Close()
            ' An empty file leaves odata Nothing, and VB compares Nothing equal to "", so
            ' output_data keeps its previous value instead of being cleared.
            If odata <> Nothing Then
                ' Drops the final two-character CRLF added by the loop, giving "a\r\nb" in the
                ' example above.
                setOutputData = Left(odata, odata.Length - 2)
            End If
        End If
    End Sub

    Public Sub writeData()
        Dim fstream As FileStream = Nothing
        Try
            ' Create truncates an existing file; if neither path opens, nothing is written, the
            ' error is logged and error_flag is set.
            fstream = New FileStream(file_path, FileMode.Create, FileAccess.Write, FileShare.Read)
        Catch fex As Exception
            Try
                fstream = New FileStream(new_path, FileMode.Create, FileAccess.Write, FileShare.Read)
            Catch fex2 As Exception
                GlobalVariable.ProgramLog.addMessage("1003 - Schreiben. FEHLER! Schreiben ist nicht möglich! Datei: '" & file_path & "'")
                GlobalVariable.error_flag = True
                Return
            End Try
        End Try
        ' No byte order mark is written here, so readData decodes the result as 1252 again.
        Dim swriter As New StreamWriter(fstream, Encoding.GetEncoding(1252))
        ' A Nothing buffer writes no characters, leaving an empty, truncated file.
        swriter.Write(getOutputData)
        swriter.Close()
        fstream.Close()
    End Sub

    Public Sub copyFile()
        Try
            ' A missing source returns silently without a log entry, unlike a failed copy.
            If File.Exists(file_path) = False Then
                Exit Sub
            End If
            ' Overwrites new_path if it already exists.
            File.Copy(file_path, new_path, True)
        Catch cex As Exception
            GlobalVariable.ProgramLog.addMessage("1001 - Kopieren. FEHLER! Kopieren ist nicht möglich!")
            Exit Sub
        End Try
    End Sub

    Public Sub deleteFile()
        Try
            ' Targets new_path, not file_path; a missing file returns silently without a log
            ' entry.
            If File.Exists(new_path) = False Then
                Exit Sub
            End If
            File.Delete(new_path)
        Catch dex As Exception
            GlobalVariable.ProgramLog.addMessage("1002 - Löschen. FEHLER! Löschen ist nicht möglich!")
            Exit Sub
        End Try
    End Sub
#End Region
End Class

''' <summary>
''' Holds the details of one entry from a remote directory listing: its name, subdirectory, size,
''' date and three permission strings. Each field has its own read-only get property and write-only
''' set property, so a value is read and written through two differently named members.
''' FTP.ftpGetFiles builds one for each accepted listing line, naming it after the line's last
''' token. It always sets the size, but sets the date and subdirectory only for lines of ten tokens.
''' </summary>
Public Class FTPFileInfo

    'Eigenschaften:

    Private ftp_file_name As String
    ''' <summary>
    ''' Folder path below the listing root, with "/" between levels, for example "a/b". It stays
    ''' Nothing for files at the root, where the listing line carries the token "none".
    ''' </summary>
    Private ftp_file_subdir As String
    ''' <summary>
    ''' Byte count taken from the fifth token of the listing line; it is 0 until set.
    ''' </summary>
    Private ftp_file_size As Long
    Private ftp_file_date As Date
    Private ftp_file_permission_read As String
    Private ftp_file_permission_write As String
    Private ftp_file_permission_exec As String

    'Konstruktoren:
    
    Sub New(ByVal ftp_file_name As String)
        Me.ftp_file_name = ftp_file_name
        ftp_file_subdir = Nothing
        ftp_file_size = 0
        ' Defaults to the moment of construction. It keeps that value when the listing line does
        ' not have the layout needed to parse a date.
        ftp_file_date = DateTime.Now
        ftp_file_permission_read = Nothing
        ftp_file_permission_write = Nothing
        ftp_file_permission_exec = Nothing
    End Sub
   
    'Properties:

    Public ReadOnly Property getFtp_file_name() As String
        Get
            Return ftp_file_name
        End Get
    End Property
    Public WriteOnly Property setFtp_file_name() As String
        Set(ByVal Value As String)
            ftp_file_name = Value
        End Set
    End Property
    Public ReadOnly Property getFtp_file_subdir() As String
        Get
            Return ftp_file_subdir
        End Get
    End Property
    Public WriteOnly Property setFtp_file_subdir() As String
        Set(ByVal Value As String)
            ftp_file_subdir = Value
        End Set
    End Property
    Public ReadOnly Property getFtp_file_size() As Long
        Get
            Return ftp_file_size
        End Get
    End Property
    Public WriteOnly Property setFtp_file_size() As Long
        Set(ByVal Value As Long)
            ftp_file_size = Value
        End Set
    End Property
    Public ReadOnly Property getFtp_file_date() As Date
        Get
            Return ftp_file_date
        End Get
    End Property
    Public WriteOnly Property setFtp_file_date() As Date
        Set(ByVal Value As Date)
            ftp_file_date = Value
        End Set
    End Property
    Public ReadOnly Property getFtp_file_permission_read() As String
        Get
            Return ftp_file_permission_read
        End Get
    End Property
    Public WriteOnly Property setFtp_file_permission_read() As String
        Set(ByVal Value As String)
            ftp_file_permission_read = Value
        End Set
    End Property
    Public ReadOnly Property getFtp_file_permission_write() As String
        Get
            Return ftp_file_permission_write
        End Get
    End Property
    Public WriteOnly Property setFtp_file_permission_write() As String
        Set(ByVal Value As String)
            ftp_file_permission_write = Value
        End Set
    End Property
    Public ReadOnly Property getFtp_file_permission_exec() As String
        Get
            Return ftp_file_permission_exec
        End Get
    End Property
    Public WriteOnly Property setFtp_file_permission_exec() As String
        Set(ByVal Value As String)
            ftp_file_permission_exec = Value
        End Set
    End Property

    'Funktionen & Methoden:
    
End Class

' Stores one update record: an action type, two groups of path, size, date and source values under
' the s_ and t_ prefixes, and a Boolean update flag. The class holds no logic. Each field has a
' read-only get property and a write-only set property under different names, so callers construct
' it with the action type and then fill the other fields one by one.
Option Explicit On
Public Class UpdateProtocol

    'Eigenschaften:

    Private action_type As String
    Private s_file_path As String
    Private s_file_size As Long
    Private s_file_date As DateTime
    Private s_source As String
    Private t_file_path As String
    ''' <summary>
    ''' Like s_file_size, this is a plain Long with no separate marker for an unset value, so an
    ''' unset size and a size of 0 read back the same.
    ''' </summary>
    Private t_file_size As Long
    Private t_file_date As DateTime
    Private t_source As String
    Private update As Boolean

    'Konstruktoren:

    Sub New(ByVal action_type As String)
        ' The action type is the only value taken at construction. The paths and sources start as
        ' Nothing, the sizes as 0 and the flag as False.
        Me.action_type = action_type
        s_file_path = Nothing
        s_file_size = 0
        ' Assigning Nothing to a DateTime stores its default value, DateTime.MinValue, not a null.
        ' An unset date therefore reads back as that value and cannot be told apart from it.
        s_file_date = Nothing
        s_source = Nothing
        t_file_path = Nothing
        t_file_size = 0
        t_file_date = Nothing
        t_source = Nothing
        update = False
    End Sub

    'Properties:

    Public ReadOnly Property getAction_type() As String
        Get
            Return action_type
        End Get
    End Property
    Public WriteOnly Property setAction_type() As String
        Set(ByVal Value As String)
            action_type = Value
        End Set
    End Property
    Public ReadOnly Property getS_file_path() As String
        Get
            Return s_file_path
        End Get
    End Property
    Public WriteOnly Property setS_file_path() As String
        Set(ByVal Value As String)
            s_file_path = Value
        End Set
    End Property
    Public ReadOnly Property getS_file_size() As Long
        Get
            Return s_file_size
        End Get
    End Property
    Public WriteOnly Property setS_file_size() As Long
        Set(ByVal Value As Long)
            s_file_size = Value
        End Set
    End Property
    Public ReadOnly Property getS_file_date() As DateTime
        Get
            Return s_file_date
        End Get
    End Property
    Public WriteOnly Property setS_file_date() As DateTime
        Set(ByVal Value As DateTime)
            s_file_date = Value
        End Set
    End Property
    Public ReadOnly Property getS_source() As String
        Get
            Return s_source
        End Get
    End Property
    Public WriteOnly Property setS_source() As String
        Set(ByVal Value As String)
            s_source = Value
        End Set
    End Property
    Public ReadOnly Property getT_file_path() As String
        Get
            Return t_file_path
        End Get
    End Property
    Public WriteOnly Property setT_file_path() As String
        Set(ByVal Value As String)
            t_file_path = Value
        End Set
    End Property
    Public ReadOnly Property getT_file_size() As Long
        Get
            Return t_file_size
        End Get
    End Property
    Public WriteOnly Property setT_file_size() As Long
        Set(ByVal Value As Long)
            t_file_size = Value
        End Set
    End Property
    Public ReadOnly Property getT_file_date() As DateTime
        Get
            Return t_file_date
        End Get
    End Property
    Public WriteOnly Property setT_file_date() As DateTime
        Set(ByVal Value As DateTime)
            t_file_date = Value
        End Set
    End Property
    Public ReadOnly Property getT_source() As String
        Get
            Return t_source
        End Get
    End Property
    Public WriteOnly Property setT_source() As String
        Set(ByVal Value As String)
            t_source = Value
        End Set
    End Property
    Public ReadOnly Property getUpdate() As Boolean
        Get
            Return update
        End Get
    End Property
    ''' <summary>
    ''' getUpdate returns False for a record whose setUpdate was never assigned.
    ''' </summary>
    Public WriteOnly Property setUpdate() As Boolean
        Set(ByVal Value As Boolean)
            update = Value
        End Set
    End Property


    'Funktionen & Methoden:

End Class

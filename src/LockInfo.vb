''' <summary>
''' Holds the product, key, user and machine details of a license request, marked serializable so
''' instances can be serialized, alongside shared connection settings that form a TCP endpoint URL.
''' Port and URL are shared fields, so Configure or set_ip_and_port changes the endpoint for every
''' caller. Call one of them before reading URL if the default local endpoint is not wanted.
''' </summary>
<Serializable()> _
Public Class LockInfo
    Private _ProductName As String
    Private _ProductVersion As String
    Private _ProductKey As String
    Private _UserName As String
    Private _MachineName As String
    Private _IPAddress As String
    Private _MacAddress As String
    Private _RequestDate As Date
    Private _LastPoll As Date
    Public Const Channel As String = "tcp"
    Public Const URI As String = "ActiveLock.rem"
    Public Shared Port As Integer = 2020
    Public Shared URL As String = Channel & "://127.0.0.1:" & Port & "/" & URI
    ''' <summary>
    ''' Although it is called on an instance, it rewrites the shared Port and URL, so the new
    ''' endpoint applies to all instances.
    ''' </summary>
    Public Sub set_ip_and_port(ByVal ip As String, ByVal port_i As Integer)
        Port = port_i
        URL = Channel & "://" & ip & ":" & port_i.ToString() & "/" & URI
    End Sub
    Public Shared Sub Configure(ByVal filePath As String)
        Dim m_reader As New IO.StreamReader(filePath)
        Dim sLine As String = ""
        Dim m_ip As String = ""
        sLine = m_reader.ReadLine()

        If sLine Is Nothing Then
            Throw New NullReferenceException("Remote information couldn't be parsed from following ini file: " + filePath)
        Else
            m_ip = sLine
        End If

        sLine = m_reader.ReadLine()
        If sLine Is Nothing Then
            Throw New NullReferenceException("Remote information couldn't be parsed from following ini file: " + filePath)
        Else
            Port = CType(sLine, Integer)
        End If
        m_reader.Close()
        URL = Channel & "://" & m_ip & ":" & Port & "/" & URI
    End Sub
    ''' <summary>
    ''' Joins MAC address and product key with no separator, so the same key on the same machine
    ''' always yields the same ID.
    ''' </summary>
    Public ReadOnly Property UniqueID() As String
        Get
            Return _MacAddress & _ProductKey
        End Get
    End Property
    Public Property ProductName() As String
        Get
            Return _ProductName
        End Get
        Set(ByVal value As String)
            _ProductName = value
        End Set
    End Property

    Public Property ProductVersion() As String
        Get
            Return _ProductVersion
        End Get
        Set(ByVal value As String)
            _ProductVersion = value
        End Set
    End Property

    Public Property ProductKey() As String
        Get
            Return _ProductKey
        End Get
        Set(ByVal value As String)
            _ProductKey = value
        End Set
    End Property

    Public Property UserName() As String
        Get
            Return _UserName
        End Get
        Set(ByVal value As String)
            _UserName = value
        End Set
    End Property

    Public Property MachineName() As String
        Get
            Return _MachineName
        End Get
        Set(ByVal value As String)
            _MachineName = value
        End Set
    End Property

    Public Property IPAddress() As String
        Get
            Return _IPAddress
        End Get
        Set(ByVal value As String)
            _IPAddress = value
        End Set
    End Property

    Public Property MacAddress() As String
        Get
            Return _MacAddress
        End Get
        Set(ByVal value As String)
            _MacAddress = value
        End Set
    End Property

    ''' <summary>
    ''' It is declared without a type, so the property is Object; the setter converts the value to
    ''' Date when storing it.
    ''' </summary>
    Public Property RequestDate()
        Get
            Return _RequestDate
        End Get
        Set(ByVal value)
            _RequestDate = value
        End Set
    End Property

    Public Property LastPoll()
        Get
            Return _LastPoll
        End Get
        Set(ByVal value)
            _LastPoll = value
        End Set
    End Property

    Public Overrides Function ToString() As String
        Return UserName & "@" & IPAddress & " using " & _
         ProductName & " " & ProductVersion
    End Function

End Class

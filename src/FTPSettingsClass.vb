''' <summary>
''' The iNEWS FTP settings. New() holds those last saved, and each property set on it is saved in
''' the registry (section FTP). The other constructor holds unsaved values for a connection test.
''' </summary>
Public Class FTPSettingsClass
    ''' <summary>
    ''' True only when built by New(), which loads the saved values; Keep checks this flag, so
    ''' setting a property on a connection-test instance changes the field but writes nothing to the
    ''' registry.
    ''' </summary>
    Private ReadOnly _Saved As Boolean
    Private _IPAddress As String
    Private _UserName As String
    Private _Password As String
    Private _ArchiveRootDir As String
    Private _FTPPort As Integer
    ''' <summary>
    ''' The initializer of 3 is what the six-argument constructor leaves, because that constructor
    ''' takes no value for this field; New() replaces it with the stored value, whose default is
    ''' "3".
    ''' </summary>
    Private _MaxRecoveryLogins As Integer = 3
    Private _UsePassive As Boolean

    Public Sub New()
        _Saved = True
        _IPAddress = Load("IPAddress", "")
        _UserName = Load("UserName", "")
        _Password = Load("Password", "")
        _ArchiveRootDir = Load("ArchiveRootDir", "")
        ' Load returns text, so CInt and CBool turn it back into numbers and booleans; a stored
        ' value that does not convert makes the constructor throw.
        _FTPPort = CInt(Load("FTPPort", "21"))
        _MaxRecoveryLogins = CInt(Load("MaxRecoveryLogins", "3"))
        _UsePassive = CBool(Load("UsePassive", "False"))
    End Sub

    ''' <summary>
    ''' _Saved stays False here, so later property sets on this instance only change its fields.
    ''' </summary>
    Public Sub New(IPAddress As String, UserName As String, Password As String, ArchiveRootDir As String, Port As Integer, Passive As Boolean)
        _IPAddress = IPAddress
        _UserName = UserName
        _Password = Password
        _ArchiveRootDir = ArchiveRootDir
        _FTPPort = Port
        _UsePassive = Passive
    End Sub

    Public Property IPAddress As String
        Get
            Return _IPAddress
        End Get
        Set(value As String)
            _IPAddress = value
            Keep("IPAddress", value)
        End Set
    End Property

    Public Property UserName As String
        Get
            Return _UserName
        End Get
        Set(value As String)
            _UserName = value
            Keep("UserName", value)
        End Set
    End Property

    Public Property Password As String
        Get
            Return _Password
        End Get
        Set(value As String)
            _Password = value
            Keep("Password", value)
        End Set
    End Property

    Public Property ArchiveRootDir As String
        Get
            Return _ArchiveRootDir
        End Get
        Set(value As String)
            _ArchiveRootDir = value
            Keep("ArchiveRootDir", value)
        End Set
    End Property

    Public Property FTPPort As Integer
        Get
            Return _FTPPort
        End Get
        Set(value As Integer)
            _FTPPort = value
            ' Keep takes a String, so the Integer is stored in its text form (2121 is kept as
            ' "2121"), which CInt in New() reads back.
            Keep("FTPPort", value)
        End Set
    End Property

    Public Property MaxRecoveryLogins As Integer
        Get
            Return _MaxRecoveryLogins
        End Get
        Set(value As Integer)
            _MaxRecoveryLogins = value
            Keep("MaxRecoveryLogins", value)
        End Set
    End Property

    Public Property UsePassive As Boolean
        Get
            Return _UsePassive
        End Get
        Set(value As Boolean)
            _UsePassive = value
            ' A Boolean is kept as "True" or "False", the form CBool in New() reads back.
            Keep("UsePassive", value)
        End Set
    End Property

    ''' <summary>
    ''' Connects Client to IPAddress at FTPPort, logs in and sets the transfer mode; any failure
    ''' throws.
    ''' </summary>
    Public Sub ConnectWithFTPClient(Client As Xceed.Ftp.FtpClient)
        Client.Connect(IPAddress, FTPPort)
        ' Connect can return without a connection, so the check turns that into an exception
        ' before Login is tried.
        If Not Client.Connected Then Throw New ApplicationException("Cannot connect to: " & IPAddress & ":" & FTPPort)
        Client.Login(UserName, Password)
        ' This is set after login; the shown client reads PassiveTransfer only when a file is
        ' sent.
        Client.PassiveTransfer = UsePassive
    End Sub

    Private Function Load(Key As String, DefaultSetting As String) As String
        ' Every instance reads the same product name and section FTP, so two instances built by
        ' New() load the same stored values.
        Return GetReg(My.Application.Info.ProductName, "FTP", Key, DefaultSetting)
    End Function

    Private Sub Keep(Key As String, Setting As String)
        If _Saved Then SetReg(My.Application.Info.ProductName, "FTP", Key, Setting)
    End Sub
End Class

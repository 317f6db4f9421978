' Stand-in for the newsroom system's FTP server, a host that can't be had here. It serves a folder
' on disk at 127.0.0.1 for one user: a sub-folder is a newsroom folder, a sub-folder holding a file
' named .queue is a queue, and each story sent to a queue is kept there as a file.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports System.Xml

Public Module Program
    Public Function Main(args() As String) As Integer
        If args.Length < 3 Then
            Console.Error.WriteLine("usage: mono NewsroomFtpServer.exe FOLDER USER PASSWORD [PORT]")
            Return 2
        End If
        Dim server As New FtpServer(args(0), args(1), args(2), If(args.Length > 3, CInt(args(3)), 21))
        server.Start()
        Console.WriteLine("Serving " & Path.GetFullPath(args(0)) & " at 127.0.0.1:" & server.Port.ToString())
        Thread.Sleep(Timeout.Infinite)
        Return 0
    End Function
End Module

Public Class FtpServer
    Public Const QueueMarker As String = ".queue"

    Private ReadOnly _root As String
    Private ReadOnly _user As String
    Private ReadOnly _password As String
    Private ReadOnly _listener As TcpListener

    Public Sub New(RootFolder As String, UserName As String, Password As String, Optional Port As Integer = 21)
        _root = Path.GetFullPath(RootFolder)
        _user = UserName
        _password = Password
        _listener = New TcpListener(IPAddress.Loopback, Port)
    End Sub

    Public ReadOnly Property Port As Integer
        Get
            Return CType(_listener.LocalEndpoint, IPEndPoint).Port
        End Get
    End Property

    Public Sub Start()
        Directory.CreateDirectory(_root)
        _listener.Start()
        Dim accepting As New Thread(AddressOf Accept) With {.IsBackground = True}
        accepting.Start()
    End Sub

    Public Sub [Stop]()
        _listener.Stop()
    End Sub

    Private Sub Accept()
        Do
            Dim client As TcpClient
            Try
                client = _listener.AcceptTcpClient()
            Catch ex As SocketException
                Return
            Catch ex As ObjectDisposedException
                Return
            End Try
            Dim session As New Thread(Sub() Serve(client)) With {.IsBackground = True}
            session.Start()
        Loop
    End Sub

    Private Sub Serve(Client As TcpClient)
        Using Client
            Dim stream As NetworkStream = Client.GetStream()
            Dim reader As New StreamReader(stream, Encoding.UTF8)
            Dim writer As New StreamWriter(stream, New UTF8Encoding(False)) With {.NewLine = vbCrLf, .AutoFlush = True}
            Dim session As New Session With {.Local = CType(Client.Client.LocalEndPoint, IPEndPoint).Address}
            Try
                writer.WriteLine("220 Newsroom FTP stand-in ready")
                Do
                    Dim line As String = reader.ReadLine()
                    If line Is Nothing Then Exit Do
                    Dim space As Integer = line.IndexOf(" "c)
                    Dim verb As String = If(space < 0, line, line.Substring(0, space)).ToUpperInvariant()
                    Dim argument As String = If(space < 0, String.Empty, line.Substring(space + 1))
                    writer.WriteLine(Answer(session, verb, argument, writer))
                    If verb = "QUIT" Then Exit Do
                Loop
            Catch ex As IOException
                ' The client went away.
            Finally
                If session.Passive IsNot Nothing Then session.Passive.Stop()
            End Try
        End Using
    End Sub

    Private Class Session
        Public UserName As String
        Public LoggedIn As Boolean
        Public Current As New List(Of String)
        Public Local As IPAddress
        Public Passive As TcpListener
        Public Active As IPEndPoint
    End Class

    ''' <summary>Carries out one command and returns its final reply.</summary>
    Private Function Answer(S As Session, Verb As String, Argument As String, Writer As StreamWriter) As String
        Select Case Verb
            Case "USER"
                S.UserName = Argument
                S.LoggedIn = False
                Return "331 Password required for " & Argument
            Case "PASS"
                S.LoggedIn = S.UserName = _user AndAlso Argument = _password
                Return If(S.LoggedIn, "230 User logged in", "530 Login incorrect")
            Case "QUIT"
                Return "221 Goodbye"
            Case "SYST"
                Return "215 UNIX Type: L8"
            Case "NOOP"
                Return "200 NOOP ok"
        End Select
        If Not S.LoggedIn Then Return "530 Not logged in"
        Select Case Verb
            Case "TYPE"
                Return "200 Type set to " & Argument
            Case "PWD"
                Return "257 """ & String.Join(".", S.Current) & """ is the current folder"
            Case "CWD"
                Dim target As List(Of String) = Resolve(S, Argument)
                If target Is Nothing Then Return "550 " & Argument & ": No such directory"
                S.Current = target
                Return "250 Current folder is " & String.Join(".", target)
            Case "MKD"
                Return MakeFolder(S, Argument)
            Case "PASV"
                If S.Passive IsNot Nothing Then S.Passive.Stop()
                S.Passive = New TcpListener(S.Local, 0)
                S.Passive.Start()
                Dim p As Integer = CType(S.Passive.LocalEndpoint, IPEndPoint).Port
                Return "227 Entering Passive Mode (" & S.Local.ToString().Replace("."c, ","c) & "," & (p \ 256).ToString() & "," & (p Mod 256).ToString() & ")"
            Case "PORT"
                Dim n() As String = Argument.Split(","c)
                If n.Length <> 6 Then Return "501 Bad PORT argument"
                S.Active = New IPEndPoint(IPAddress.Parse(String.Join(".", n, 0, 4)), CInt(n(4)) * 256 + CInt(n(5)))
                Return "200 PORT command successful"
            Case "STOR"
                Return Store(S, Argument, Writer)
        End Select
        Return "502 " & Verb & " not implemented"
    End Function

    Private Function DiskPath(Folder As List(Of String)) As String
        Return Path.Combine(_root, Path.Combine(Folder.ToArray()))
    End Function

    ''' <summary>
    ''' A dot path: one that begins with "." starts at the current folder, any other at the top.
    ''' Names match whatever their case; a path with an empty name, such as "ROOT.", names no folder.
    ''' </summary>
    Private Function Resolve(S As Session, DotPath As String) As List(Of String)
        Dim relative As Boolean = DotPath.StartsWith(".")
        Dim folder As New List(Of String)(If(relative, S.Current, New List(Of String)))
        For Each name As String In If(relative, DotPath.Substring(1), DotPath).Split("."c)
            If name.Length = 0 Then Return Nothing
            Dim match As String = Nothing
            For Each candidate As String In Directory.GetDirectories(DiskPath(folder))
                If String.Equals(Path.GetFileName(candidate), name, StringComparison.OrdinalIgnoreCase) Then match = Path.GetFileName(candidate)
            Next
            If match Is Nothing Then Return Nothing
            folder.Add(match)
        Next
        Return folder
    End Function

    Private Function IsQueue(Folder As List(Of String)) As Boolean
        Return File.Exists(Path.Combine(DiskPath(Folder), QueueMarker))
    End Function

    ''' <summary>MKD d.NAME makes a folder and MKD q.NAME a queue, in the current folder.</summary>
    Private Function MakeFolder(S As Session, Argument As String) As String
        Dim kind As String = If(Argument.Length > 2, Argument.Substring(0, 2).ToLowerInvariant(), String.Empty)
        Dim name As String = If(Argument.Length > 2, Argument.Substring(2), String.Empty)
        If (kind <> "d." AndAlso kind <> "q.") OrElse name.Contains(".") Then Return "501 Use MKD d.NAME or MKD q.NAME"
        If IsQueue(S.Current) Then Return "550 " & String.Join(".", S.Current) & " is a queue and holds no folders"
        Dim dotted As New List(Of String)(S.Current)
        dotted.Add(name)
        If Resolve(S, "." & name) IsNot Nothing Then Return "550 " & String.Join(".", dotted) & " already exists"
        Directory.CreateDirectory(DiskPath(dotted))
        If kind = "q." Then File.WriteAllText(Path.Combine(DiskPath(dotted), QueueMarker), String.Empty)
        Return "257 """ & String.Join(".", dotted) & """ created"
    End Function

    ''' <summary>Keeps a well-formed XML story in the current queue; anything else is refused with 451.</summary>
    Private Function Store(S As Session, Name As String, Writer As StreamWriter) As String
        If Not IsQueue(S.Current) Then Return "550 " & String.Join(".", S.Current) & " is not a queue"
        If S.Passive Is Nothing AndAlso S.Active Is Nothing Then Return "425 Use PORT or PASV first"
        Writer.WriteLine("150 Opening data connection for " & Name)
        Dim story As New MemoryStream()
        Try
            Dim data As TcpClient
            If S.Passive IsNot Nothing Then
                data = S.Passive.AcceptTcpClient()
            Else
                data = New TcpClient()
                data.Connect(S.Active)
            End If
            Using data
                data.GetStream().CopyTo(story)
            End Using
        Catch ex As SocketException
            Return "425 Cannot open data connection"
        Finally
            If S.Passive IsNot Nothing Then S.Passive.Stop()
            S.Passive = Nothing
            S.Active = Nothing
        End Try
        Try
            Dim xml As New XmlDocument()
            xml.LoadXml(Encoding.UTF8.GetString(story.ToArray()))
        Catch ex As XmlException
            Return "451 Story rejected: not well-formed XML (" & ex.Message & ")"
        End Try
        File.WriteAllBytes(Path.Combine(DiskPath(S.Current), Path.GetFileName(Name)), story.ToArray())
        Return "226 Story stored in " & String.Join(".", S.Current)
    End Function
End Class

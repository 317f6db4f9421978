' Stand-in for the commercial Xceed FTP client library (Xceed.Ftp), which no registry serves.
' It holds only the members that the program calls and speaks plain FTP over TCP to any server.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

Namespace Xceed.Ftp

    Public Class FtpReply
        ''' <summary>The whole reply as the server sent it, code and text, one line per reply line.</summary>
        Public ReadOnly Property Message As String

        Friend Sub New(Message As String)
            Me.Message = Message
        End Sub
    End Class

    Public Class ReplyReceivedEventArgs
        Inherits EventArgs

        Public ReadOnly Property Reply As FtpReply

        Friend Sub New(Reply As FtpReply)
            Me.Reply = Reply
        End Sub
    End Class

    ''' <summary>
    ''' An FTP client. Every reply raises ReplyReceived; a 4xx or 5xx reply throws an exception
    ''' whose Message is that reply.
    ''' </summary>
    Public Class FtpClient
        Private Const TimeoutMilliseconds As Integer = 15000

        Private _control As TcpClient
        Private _reader As StreamReader
        Private _stream As NetworkStream

        Public Event ReplyReceived As EventHandler(Of ReplyReceivedEventArgs)

        Public Property PassiveTransfer As Boolean

        Public ReadOnly Property Connected As Boolean
            Get
                Return _control IsNot Nothing
            End Get
        End Property

        ''' <summary>A host that does not answer leaves Connected False; nothing is thrown.</summary>
        Public Sub Connect(Host As String, Optional Port As Integer = 21)
            Dim client As New TcpClient()
            Try
                If Not client.ConnectAsync(Host, Port).Wait(TimeoutMilliseconds) Then
                    client.Close()
                    Return
                End If
            Catch ex As Exception
                client.Close()
                Return
            End Try
            client.ReceiveTimeout = TimeoutMilliseconds
            _control = client
            _stream = client.GetStream()
            _reader = New StreamReader(_stream, Encoding.UTF8)
            Try
                ReadReply()
            Catch ex As Exception
                Drop()
            End Try
        End Sub

        Public Sub Login(UserName As String, Password As String)
            Dim reply As String = Command("USER " & UserName)
            If reply.StartsWith("3") Then Command("PASS " & Password)
        End Sub

        Public Sub ChangeCurrentFolder(Folder As String)
            Command("CWD " & Folder)
        End Sub

        ''' <summary>The folder that PWD names between quotes.</summary>
        Public Function GetCurrentFolder() As String
            Dim reply As String = Command("PWD")
            Dim first As Integer = reply.IndexOf(""""c)
            Dim last As Integer = reply.LastIndexOf(""""c)
            If first < 0 OrElse last <= first Then Return String.Empty
            Return reply.Substring(first + 1, last - first - 1)
        End Function

        Public Sub CreateFolder(Folder As String)
            Command("MKD " & Folder)
        End Sub

        ''' <summary>Sends the stream as STOR RemoteFileName over a PASV or PORT data connection.</summary>
        Public Sub SendFile(Source As Stream, RemoteFileName As String)
            Command("TYPE I")
            Dim data As TcpClient = Nothing
            Dim listener As TcpListener = Nothing
            Try
                If PassiveTransfer Then
                    data = OpenPassive()
                    Command("STOR " & RemoteFileName)
                Else
                    Dim local As IPEndPoint = CType(_control.Client.LocalEndPoint, IPEndPoint)
                    listener = New TcpListener(local.Address, 0)
                    listener.Start()
                    Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
                    Command("PORT " & local.Address.ToString().Replace("."c, ","c) & "," & (port \ 256).ToString() & "," & (port Mod 256).ToString())
                    Command("STOR " & RemoteFileName)
                    Dim accepted As Threading.Tasks.Task(Of TcpClient) = listener.AcceptTcpClientAsync()
                    If Not accepted.Wait(TimeoutMilliseconds) Then Throw New IOException("The server did not open the data connection.")
                    data = accepted.Result
                End If
                Source.CopyTo(data.GetStream())
            Finally
                If data IsNot Nothing Then data.Close()
                If listener IsNot Nothing Then listener.Stop()
            End Try
            Check(ReadReply())
        End Sub

        Public Sub Disconnect()
            If _control Is Nothing Then Return
            Try
                Command("QUIT")
            Catch ex As Exception
                ' The connection is closed below whatever the server answers.
            End Try
            Drop()
        End Sub

        Private Function OpenPassive() As TcpClient
            Dim reply As String = Command("PASV")
            Dim open As Integer = reply.IndexOf("("c)
            Dim close As Integer = reply.IndexOf(")"c, open + 1)
            Dim parts() As String = reply.Substring(open + 1, close - open - 1).Split(","c)
            Dim host As String = String.Join(".", parts, 0, 4)
            Dim client As New TcpClient()
            client.Connect(host, CInt(parts(4)) * 256 + CInt(parts(5)))
            Return client
        End Function

        ''' <summary>Sends one command and returns its reply, which throws when it is 4xx or 5xx.</summary>
        Private Function Command(Line As String) As String
            If _control Is Nothing Then Throw New InvalidOperationException("Not connected to an FTP server.")
            Dim bytes() As Byte = Encoding.UTF8.GetBytes(Line & vbCrLf)
            Try
                _stream.Write(bytes, 0, bytes.Length)
            Catch ex As IOException
                Drop()
                Throw
            End Try
            Return Check(ReadReply())
        End Function

        Private Shared Function Check(Reply As String) As String
            If Reply.StartsWith("4") OrElse Reply.StartsWith("5") Then Throw New IOException(Reply)
            Return Reply
        End Function

        ''' <summary>Reads one reply whole: a line "ddd-" opens a multi-line reply that "ddd " ends.</summary>
        Private Function ReadReply() As String
            Dim lines As New List(Of String)
            Do
                Dim line As String
                Try
                    line = _reader.ReadLine()
                Catch ex As IOException
                    line = Nothing
                End Try
                If line Is Nothing Then
                    Drop()
                    Throw New IOException("The FTP server closed the connection.")
                End If
                lines.Add(line)
                If lines(0).Length < 4 OrElse lines(0)(3) <> "-"c Then Exit Do
                If line.Length >= 4 AndAlso line.StartsWith(lines(0).Substring(0, 3)) AndAlso line(3) = " "c Then Exit Do
            Loop
            Dim reply As String = String.Join(Environment.NewLine, lines)
            RaiseEvent ReplyReceived(Me, New ReplyReceivedEventArgs(New FtpReply(reply)))
            Return reply
        End Function

        Private Sub Drop()
            If _control IsNot Nothing Then _control.Close()
            _control = Nothing
            _reader = Nothing
            _stream = Nothing
        End Sub
    End Class
End Namespace

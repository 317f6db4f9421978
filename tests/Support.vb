Imports System.IO
Imports System.Text
Imports Galritra

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the tests share: the stand-in newsroom server, .rxl files, message boxes answered the way a
''' user would, and a clean slate of saved settings.
''' </summary>
Friend Module Support
    Friend Const User As String = "editor"
    Friend Const Password As String = "secret"
    Private ReadOnly TestFolder As String = Path.Combine(Path.GetTempPath(), "galritra-tests")
    Friend ReadOnly ServerFolder As String = Path.Combine(TestFolder, "server")
    Private _Server As FtpServer

    Friend ReadOnly Property ProgramFolder As String
        Get
            Return Galritra.My.Application.Info.DirectoryPath
        End Get
    End Property

    ''' <summary>
    ''' Forgets every saved setting, log and test file, starts the stand-in server on an empty tree holding only
    ''' the archive root ROOT (a queue or a folder), and saves settings that point at it.
    ''' </summary>
    Friend Sub FreshStart(Optional RootIsQueue As Boolean = False, Optional Passive As Boolean = False)
        If _Server Is Nothing Then
            _Server = New FtpServer(ServerFolder, User, Password)
            _Server.Start()
        End If
        If Directory.Exists(TestFolder) Then Directory.Delete(TestFolder, True)
        Directory.CreateDirectory(Path.Combine(ServerFolder, "ROOT"))
        If RootIsQueue Then File.WriteAllText(Path.Combine(ServerFolder, "ROOT", FtpServer.QueueMarker), "")
        For Each log As String In {"ArcDistError.log", "LostFiles.rxl", "BadXMLRecord.log"}
            File.Delete(Path.Combine(ProgramFolder, log))
        Next
        RegistryClass.DelReg(Galritra.My.Application.Info.ProductName)
        Distribution.FTPSettings = New FTPSettingsClass With {.IPAddress = "127.0.0.1", .UserName = User, .Password = Password,
                                                               .ArchiveRootDir = "ROOT", .FTPPort = 21, .UsePassive = Passive}
        Distribution.Recovery = New Distribution.RecoveryInfo()
        Distribution.YMSampleMode = False
        Distribution.bCancelConversion = False
        Distribution.iReject = 0
    End Sub

    ''' <summary>The stories that the server keeps in the queue at that dot path under its top.</summary>
    Friend Function Stories(DotPath As String) As String()
        Dim folder As String = Path.Combine(ServerFolder, Path.Combine(DotPath.Split("."c)))
        If Not Directory.Exists(folder) Then Return New String() {}
        Return Directory.GetFiles(folder).Where(Function(f) Path.GetFileName(f) <> FtpServer.QueueMarker).
            Select(Function(f) File.ReadAllText(f)).OrderBy(Function(s) s).ToArray()
    End Function

    Friend Function IsQueue(DotPath As String) As Boolean
        Return File.Exists(Path.Combine(ServerFolder, Path.Combine(DotPath.Split("."c)), FtpServer.QueueMarker))
    End Function

    Friend Function SubFolders(DotPath As String) As String()
        Return Directory.GetDirectories(Path.Combine(ServerFolder, Path.Combine(DotPath.Split("."c)))).
            Select(Function(d) Path.GetFileName(d)).OrderBy(Function(n) n).ToArray()
    End Function

    ''' <summary>A story as the newsroom keeps it: an NSML document.</summary>
    Friend Function Story(Text As String) As String
        Return "<nsml version=""-//AVID//DTD NSML 1.0//EN""><body><p>" & Text & "</p></body></nsml>"
    End Function

    ''' <summary>One record of an .rxl file: date (yyyyMMdd), queue, rolodex letter and story.</summary>
    Friend Function Record(RecordDate As String, Queue As String, Letter As String, NSML As String) As String()
        Return {RecordDate, Queue, Letter, NSML}
    End Function

    ''' <summary>Writes an .rxl export as the newsroom exporter does and returns its full path.</summary>
    Friend Function WriteRxl(Folder As String, Name As String, ParamArray Records()() As String) As String
        Dim text As New StringBuilder()
        text.Append("<GALRITRA SITEID=""WKRP"" ORIGINALPATH=""ARCHIVE.OLD"" VERSION=""2.1"" CONVERSIONDATE=""20240301"">" & vbCrLf)
        For i As Integer = 0 To Records.Length - 1
            Dim r() As String = Records(i)
            text.Append("<NRCS_RECORD RECORDNUMBER=""" & i & """ DATE=""" & r(0) & """ INEWSQ=""" & r(1) & """ IFROLODEX=""" & r(2) & """ ORIGINALFILE=""story" & i & """>" & vbCrLf)
            text.Append(Security.SecurityElement.Escape(r(3)) & vbCrLf)
            text.Append("</NRCS_RECORD>" & vbCrLf)
        Next
        text.Append("</GALRITRA>")
        Directory.CreateDirectory(Folder)
        Dim file As String = Path.Combine(Folder, Name)
        IO.File.WriteAllText(file, text.ToString(), New UTF8Encoding(False))
        Return file
    End Function

    Friend Function NewFolder() As String
        Dim folder As String = Path.Combine(TestFolder, Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ''' <summary>
    ''' Runs Work, answering its message boxes in turn with Answers (the last one for any further box),
    ''' as a user would click, and returns the text of each box. OnPump, when given, runs each time
    ''' the program lets events through; what it clicks it should post with BeginInvoke.
    ''' </summary>
    Friend Function Answering(Answers() As DialogResult, Work As Action, Optional OnPump As Action = Nothing) As List(Of String)
        Dim said As New List(Of String)
        Dim clock As New Timer With {.Interval = 20}
        AddHandler clock.Tick,
            Sub()
                For Each box As Form In Application.OpenForms.Cast(Of Form).ToList()
                    If box.GetType().Name <> "MessageBoxForm" Then Continue For
                    said.Add(CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box)))
                    box.DialogResult = Answers(Math.Min(said.Count, Answers.Length) - 1)
                Next
                If OnPump IsNot Nothing Then OnPump()
            End Sub
        clock.Start()
        Try
            Work()
        Finally
            clock.Stop()
            clock.Dispose()
        End Try
        Return said
    End Function

    ''' <summary>The program's main window, loaded and shown, as the application framework starts it.</summary>
    Friend Function OpenMainWindow() As frmArcDist2
        Dim main As frmArcDist2 = Galritra.My.MyProject.Forms.frmArcDist2
        main.Show()
        Application.DoEvents()
        Return main
    End Function

    ''' <summary>Closes the main window without its FormClosing handler, which ends the process.</summary>
    Friend Sub CloseMainWindow()
        Galritra.My.MyProject.Forms.frmArcDist2 = Nothing
    End Sub
End Module

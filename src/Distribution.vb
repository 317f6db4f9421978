' Reads archive files record by record and uploads each record's NSML text over FTP into a server
' folder chosen by the upload mode, creating missing folders and queues on the way. DoDistribution
' drives the run: ConnectToINEWS logs in, then for each file it reads records and passes each to
' UploadRecord, which times UploadToINEWS; that picks the folder path and calls CreateINEWSPath,
' NewFolder and MakeAllMonths when the path is missing. After each read, RecoveryInfo stores the
' file, offset and record count in the registry, so an interrupted run can resume where it
' stopped. The FTP client, the current reader rxl, Recovery and the cancel flag are module state
' shared by all these methods. Recovery has no instance here, so it must be assigned before
' DoDistribution runs.
Imports System.Threading
Imports Xceed.Ftp
Imports System.IO
Friend Module Distribution

    ''' <summary>
    ''' Holds the record most recently read by DoDistribution; it is replaced on every read.
    ''' </summary>
    Private RXLRecord As New RXLArchiveClass.RXLRecord

    ''' <summary>
    ''' Declared WithEvents so the ReplyReceived handler at the end of the module sees server
    ''' replies. KillFTP(True) sets it to Nothing, and ConnectToINEWS creates a new client when it
    ''' finds Nothing.
    ''' </summary>
    Private WithEvents iNEWSFTP As New FtpClient
    ''' <summary>
    ''' Overwritten by the ReplyReceived handler with the text of each server reply.
    ''' </summary>
    Private LastFTPReply As String = String.Empty
    ''' <summary>
    ''' Restarted for each upload in UploadRecord; its elapsed time becomes the sample that CalcRPM
    ''' averages.
    ''' </summary>
    Private SW As New Stopwatch

    ''' <summary>
    ''' Indexed by FolderType (Directory 0 gives "d.", Queue 1 gives "q.") to prefix names passed to
    ''' CreateFolder, so the two lists must stay in the same order.
    ''' </summary>
    Private FolderKind() As String = {"d.", "q."}

    ''' <summary>
    ''' Checked before each record is read; setting it from outside stops the run at the next record
    ''' with ConversionCancelledByUser.
    ''' </summary>
    Public bCancelConversion As Boolean = False
    Public FTPSettings As New FTPSettingsClass
    ''' <summary>
    ''' DoDistribution and UploadToINEWS take their own mode parameter, which hides this field
    ''' inside them.
    ''' </summary>
    Public UploadMode As UploadModeEnum = UploadModeEnum.YearMonth
    ''' <summary>
    ''' Current archive reader; UploadToINEWS and MakeAllMonths read its UseLongMonthNames to build
    ''' month folder names, so the setting applied to each file also governs folder creation.
    ''' </summary>
    Public rxl As New RXLArchiveClass
    ''' <summary>
    ''' When True, a record is skipped once the sampler reports a count of 2 or more for its date;
    ''' otherwise its date is counted and the record is uploaded.
    ''' </summary>
    Public YMSampleMode As Boolean = False
    ''' <summary>
    ''' Counts records the server refused with a 451 reply; these are appended to LostFiles.rxl and
    ''' the run goes on.
    ''' </summary>
    Public iReject As Integer = 0
    Public Logger As ErrorLogger = New ErrorLogger(Path.Combine(My.Application.Info.DirectoryPath, "ArcDistError.log"), 150)

    ''' <summary>
    ''' Selects the folder path in UploadToINEWS: for a record dated 20190305 with short month
    ''' names, YearMonth gives root.2019.MAR, YearMonthDay gives root.2019.MAR.05, YearMonthDayQueue
    ''' adds the record's queue, Rolodex uses its letter, and SingleQueue uses the root itself.
    ''' </summary>
    Public Enum UploadModeEnum
        SingleQueue = 0
        YearMonth
        YearMonthDay
        YearMonthDayQueue
        Rolodex
    End Enum

    ''' <summary>
    ''' DoDistribution only uses NoErrors internally; if it is still NoErrors when the run ends, it
    ''' becomes ConversionComplete and the recovery data is cleared.
    ''' </summary>
    Public Enum ConversionCompletionFlags
        NoErrors
        ConversionComplete
        ConversionCancelledByUser
        ConversionCancelledByError

    End Enum

    Private Enum FolderType
        Directory = 0
        Queue = 1
    End Enum

    ''' <summary>
    ''' Stores the resume point in the registry, in the product's Recovery section, so it survives a
    ''' restart; only PendingRecovery is held in memory, and it starts False for each new instance.
    ''' </summary>
    Public Class RecoveryInfo
        Property RecoveryIndicated() As Boolean
            Get
                Return CBool(RegistryClass.GetReg(My.Application.Info.ProductName, "Recovery", "RecoveryRequired", "False"))
            End Get
            Set(value As Boolean)
                RegistryClass.SetReg(My.Application.Info.ProductName, "Recovery", "RecoveryRequired", value.ToString)
            End Set
        End Property

        Property Offset() As Long
            Get

                ' Defaults to 0, and DoDistribution refuses to resume from an offset of 0 or less.
                Return CLng(RegistryClass.GetReg(My.Application.Info.ProductName, "Recovery", "Offset", "0"))
            End Get
            Set(value As Long)
                RegistryClass.SetReg(My.Application.Info.ProductName, "Recovery", "Offset", value.ToString)
            End Set
        End Property

        ''' <summary>
        ''' Removes the stored values, then the setters below write defaults back (RecoveryRequired
        ''' False, Offset 0, RecordNumber -1, SessionRecords 0), while Filename = Nothing removes
        ''' the File value again.
        ''' </summary>
        Public Sub Clear()
            RegistryClass.DelReg(My.Application.Info.ProductName, "Recovery", "")
            PendingRecovery = False
            RecoveryIndicated = False
            Filename = Nothing
            Offset = 0
            RecordNumber = -1
            SessionRecords = 0
        End Sub
        Public Sub New()

        End Sub

        Private _PendingRecovery As Boolean

        Property PendingRecovery() As Boolean
            Get
                Return _PendingRecovery
            End Get
            Set(value As Boolean)
                _PendingRecovery = value
            End Set
        End Property
        ''' <summary>
        ''' Stored as the full path string; an empty or missing value reads back as Nothing, and
        ''' assigning Nothing deletes the stored value.
        ''' </summary>
        Property Filename() As FileInfo
            Get
                Dim retval As FileInfo
                Dim RegValue As String = RegistryClass.GetReg(My.Application.Info.ProductName, "Recovery", "File", "")
                If RegValue.Length > 0 Then
                    retval = New FileInfo(RegValue)
                Else
                    retval = Nothing
                End If
                Return retval
            End Get
            Set(value As FileInfo)
                If value IsNot Nothing Then
                    RegistryClass.SetReg(My.Application.Info.ProductName, "Recovery", "File", value.FullName)
                    Return
                End If
                RegistryClass.DelReg(My.Application.Info.ProductName, "Recovery", "File")
            End Set
        End Property

        ReadOnly Property Path() As IO.DirectoryInfo
            Get
                Dim retval As IO.DirectoryInfo
                ' Nothing when no file is stored or the stored file is gone.
                If Filename IsNot Nothing AndAlso Filename.Exists Then
                    retval = Filename.Directory
                Else
                    retval = Nothing
                End If
                Return retval
            End Get
        End Property

        Property RecordNumber() As Long
            Get
                ' Defaults to -1 when no record position has been stored.
                Return CInt(RegistryClass.GetReg(My.Application.Info.ProductName, "Recovery", "RecordNumber", "-1"))
            End Get
            Set(value As Long)
                RegistryClass.SetReg(My.Application.Info.ProductName, "Recovery", "RecordNumber", CStr(value))
            End Set
        End Property

        Property SessionRecords() As Long
            Get
                Return CLng(RegistryClass.GetReg(My.Application.Info.ProductName, "Recovery", "SessionRecords", "0"))
            End Get
            Set(value As Long)
                RegistryClass.SetReg(My.Application.Info.ProductName, "Recovery", "SessionRecords", CStr(value))
            End Set
        End Property

    End Class

    Public Recovery As RecoveryInfo

    ''' <summary>
    ''' Disconnects only when connected; with SetToNothing the client is dropped, so the next
    ''' ConnectToINEWS starts with a new one. Any error is rethrown as a new Exception with the
    ''' original message and inner exception, and each caller logs it.
    ''' </summary>
    Public Sub KillFTP(Optional SetToNothing As Boolean = False)
        Try
            If Not (IsNothing(Distribution.iNEWSFTP)) Then

                If Distribution.iNEWSFTP.Connected Then

                    Distribution.iNEWSFTP.Disconnect()
                End If

                If SetToNothing Then
                    Distribution.iNEWSFTP = Nothing

                End If
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex.InnerException)
        End Try

    End Sub

    ''' <summary>
    ''' Uploads every record of every file in FileList and updates the label, status text and
    ''' progress bar as it goes. It returns at the first failure, leaving the registry recovery data
    ''' in place so that a later call with PendingRecovery set can resume.
    ''' </summary>
    Public Function DoDistribution(ByVal FileList() As FileInfo, ByVal UploadMode As UploadModeEnum, ByVal FileCounter As Label, ByVal RPMCounter As ToolStripStatusLabel, ByVal ProgressBar As ProgressBar) As ConversionCompletionFlags

        ' Every failure or cancel path overwrites this value, so only a run that finishes all
        ' files reaches the success branch at Cancel.
        Dim RetVal As ConversionCompletionFlags = ConversionCompletionFlags.NoErrors
        Dim MSG As String = String.Empty
        ' Receives the milliseconds of the latest upload through UploadRecord's ByRef parameter
        ' and is the sample passed to CalcRPM.
        Dim iLastRPM As Integer = -1
        ' A new sampler for each call, so sample-mode counts start from zero on every run.
        Dim samp As New SampleRestore.Sample_Type

        ' If login fails, no file is read and the method goes straight to the final disconnect.
        If ConnectToINEWS(FTPSettings) Then

            Dim LastRecord As Long = 0

            FileCounter.ForeColor = Color.Black

            For Each RF As FileInfo In FileList

                ' While a resume is pending, the stored file is opened in place of RF, so a
                ' resumed run reads the stored file first and then the remaining entries of
                ' FileList from their start.
                If Distribution.Recovery.PendingRecovery Then

                    If Distribution.Recovery.Offset > 0 Then
                        ' Opens at the stored byte offset and restores the record count, so
                        ' progress and numbering continue from the interrupted record rather than
                        ' from 1.
                        rxl = New RXLArchiveClass(Distribution.Recovery.Filename.FullName, Distribution.Recovery.Offset)
                        rxl.RecordCount = Distribution.Recovery.RecordNumber
                        FileCounter.Text = Distribution.Recovery.SessionRecords.ToString

                    Else
                        MsgBox("Recovery position: " & Distribution.Recovery.Offset.ToString & " is invalid!", MsgBoxStyle.Exclamation)
                        Try
                            KillFTP(True)
                        Catch ex As Exception
                            Logger.Logit("Kill FTP Error(1): " & ex.Message, False)
                        End Try
                        Return ConversionCompletionFlags.ConversionCancelledByError
                    End If


                Else

                    ' A file whose header will not load ends the run with an error.
                    Try
                        rxl = New RXLArchiveClass(RF.FullName)
                    Catch ex As Exception
                        Logger.Logit(ex.Message, False)
                        RetVal = ConversionCompletionFlags.ConversionCancelledByError
                        Exit For
                    End Try

                End If
                ' Read again for each file, so a change to the setting applies from the next file
                ' on and changes the month names used in folder paths.
                rxl.UseLongMonthNames = CBool(RegistryClass.GetReg(My.Application.Info.ProductName, "Startup", "UseFullMonthnames", "False"))
                LastRecord = rxl.LastRecord
                ' A file reporting no records (LastRecord 0 or less) ends the whole run with
                ' ConversionCancelledByError instead of skipping to the next file.
                If LastRecord > 0 Then

                    ' For example, resuming at record 250 of 1000 starts the bar at 25.
                    ProgressBar.Value = (rxl.RecordCount / LastRecord) * 100
                    ' Recovery is marked before the first record, so a crash anywhere in the file
                    ' leaves a resumable position in the registry. A resumed file keeps its stored
                    ' name, and the files after it start from their beginning.
                    If Not Distribution.Recovery.PendingRecovery Then Recovery.Filename = RF
                    Recovery.RecoveryIndicated = True
                    Distribution.Recovery.PendingRecovery = False

                    Do Until rxl.EndOfRXL
                        If Not bCancelConversion Then

                            ' Captured before the read so that a failed upload can rewind the
                            ' stored resume offset to the start of this record.
                            Dim RecordStart As Long = rxl.Offset
                            Try

                                RXLRecord = rxl.GetRecord


                            Catch ex As Exception
                                ' A read failure shows a message, drops the FTP client and ends
                                ' the run as cancelled by error.
                                MsgBox("GetRecord: " & ex.Message, MsgBoxStyle.Critical)
                                Try
                                    KillFTP(True)
                                Catch ex1 As Exception
                                    Logger.Logit("Kill FTP Error(2): " & ex1.Message, False)
                                End Try

                                RetVal = ConversionCompletionFlags.ConversionCancelledByError
                                Logger.Logit(ex.Message, False)
                                GoTo Cancel
                            End Try
                            ' The resume position is saved after each read and before the upload,
                            ' so it follows what was read; a failed upload puts it back to the start
                            ' of that record. SessionRecords gets the same value as RecordNumber.
                            Recovery.Offset = rxl.Offset
                            Recovery.RecordNumber = rxl.RecordCount
                            Recovery.SessionRecords = rxl.RecordCount
                            ' For example, record 333 of 1000 gives 33; the value is capped at the
                            ' bar's Maximum in case the count passes LastRecord.
                            Dim PercentDone As Integer = CInt(rxl.RecordCount / LastRecord * 100)
                            If PercentDone > ProgressBar.Maximum Then
                                PercentDone = ProgressBar.Maximum
                            End If
                            ProgressBar.Value = PercentDone

                            If YMSampleMode Then
                                ' A skipped record still updates the counters, and the RPM shown
                                ' reuses the last upload time as a new sample.
                                If Not IsNothing(RXLRecord) AndAlso samp.YM(RXLRecord.RecordDate) >= 2 Then
                                    FileCounter.Text = Recovery.SessionRecords.ToString("N0")
                                    RPMCounter.Text = "RPM: " & CalcRPM(iLastRPM).ToString("N0")
                                    Continue Do
                                End If
                                If Not IsNothing(RXLRecord) Then
                                    samp.Increment(RXLRecord.RecordDate)
                                End If
                            End If

                            ' A Nothing record is not uploaded, but the resume position saved
                            ' above has already moved past it.
                            If Not IsNothing(RXLRecord) Then
                                Try

                                    Distribution.UploadRecord(RXLRecord, UploadMode, iLastRPM)
                                    FileCounter.Text = Recovery.SessionRecords.ToString("N0")
                                    RPMCounter.Text = "RPM: " & CalcRPM(iLastRPM).ToString("N0")


                                Catch ex As Exception
                                    ' Rewinds the saved position so a resume reads this record
                                    ' again: if record 42 fails, the offset returns to where
                                    ' record 42 starts and RecordNumber is stored as 41.
                                    Recovery.Offset = RecordStart
                                    Recovery.RecordNumber = rxl.RecordCount - 1
                                    Recovery.SessionRecords = rxl.RecordCount - 1
                                    MSG = "Upload Error: " & ex.Message
                                    Logger.Logit(MSG, False)
                                    MsgBox(MSG, MsgBoxStyle.Critical)
                                    If Not (IsNothing(ex.InnerException)) Then

                                        ' An inner message of "Stop" comes from the
                                        ' lost-connection and max-logins errors. It jumps to
                                        ' Cancel without dropping the client here, and the final
                                        ' KillFTP still disconnects.
                                        If ex.InnerException.Message = "Stop" Then
                                            RetVal = ConversionCompletionFlags.ConversionCancelledByError
                                            GoTo Cancel
                                        End If
                                    End If

                                    Try
                                        KillFTP(True)
                                    Catch ex1 As Exception
                                        Logger.Logit("Kill FTP Error(3): " & ex1.Message, False)
                                        MsgBox("FTP Kill Error: " & ex1.Message)
                                    End Try
                                    RetVal = ConversionCompletionFlags.ConversionCancelledByError
                                    GoTo Cancel
                                End Try

                            End If
                            ' Lets the form repaint and handle a cancel click that sets
                            ' bCancelConversion before the next record.
                            Application.DoEvents()
                        Else
                            ' Cancellation is checked only between records, so the record shown is
                            ' the last one read.
                            MSG = "Conversion Cancelled on record #" & Recovery.SessionRecords.ToString
                            Logger.Logit(MSG, False)
                            MsgBox(MSG, MsgBoxStyle.Information)
                            RetVal = ConversionCompletionFlags.ConversionCancelledByUser
                            GoTo Cancel

                        End If
                    Loop

                Else
                    ' The misspelled log text is kept as is; a file whose LastRecord is 0 or less
                    ' ends the run here.
                    RetVal = ConversionCompletionFlags.ConversionCancelledByError
                    Logger.Logit("LastRecoved = 0", False)
                    Try
                        KillFTP(True)
                    Catch ex As Exception
                        Logger.Logit("Kill FTP Error(4): " & ex.Message, False)
                    End Try

                    Exit For

                End If
            Next
' Every early exit from the record loop jumps here, and only an unchanged NoErrors clears the
' registry recovery data.
Cancel:
            If RetVal = ConversionCompletionFlags.NoErrors Then
                RetVal = ConversionCompletionFlags.ConversionComplete
                Recovery.Clear()
            End If
        End If
        Try
            ' Runs on every path, including failed login, and disconnects without discarding the
            ' client.
            KillFTP()
        Catch ex As Exception
            Logger.Logit("FTP Kill Error after last record: " & ex.Message, False)
        End Try

        Return RetVal
    End Function

    ''' <summary>
    ''' Times one upload and writes the elapsed milliseconds to ElapsedMilliseconds only when it
    ''' succeeds. A disconnected client raises an error whose inner message "Stop" tells
    ''' DoDistribution not to retry, and other errors pass up with their message and inner
    ''' exception.
    ''' </summary>
    Private Sub UploadRecord(ByVal ArchiveRecord As RXLArchiveClass.RXLRecord, ByVal UploadMode As UploadModeEnum, ByRef ElapsedMilliseconds As Integer)
        Dim MSG As String = String.Empty
        SW = Stopwatch.StartNew()
        Try
            If iNEWSFTP.Connected Then
                Try
                    UploadToINEWS(ArchiveRecord, UploadMode)
                    ElapsedMilliseconds = SW.ElapsedMilliseconds
                Catch ex As Exception
                    Throw New Exception(ex.Message, ex.InnerException)
                End Try

            Else
                MSG = "UploadRecord Method Reports: Lost connection to iNEWS FTP!"
                Logger.Logit(MSG, False)
                Throw New System.Exception("FTP Not Connected", New Exception("Stop"))

            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex.InnerException)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only after connect, login, passive mode and the change to ArchiveRootDir all
    ''' succeed. A live connection is closed first and followed by a 15-second pause. A failed
    ''' Connect is only logged, and the Connected check that follows decides the result.
    ''' </summary>
    Private Function ConnectToINEWS(ByVal FTPSettings As FTPSettingsClass) As Boolean
        Dim MSG As String
        If iNEWSFTP Is Nothing Then iNEWSFTP = New FtpClient
        With iNEWSFTP
            If .Connected Then
                Cursor.Current = Cursors.WaitCursor
                Try
                    .Disconnect()
                Catch ex As Exception
                    Logger.Logit("Error Disconnecting From iNEWS in ConnectToINEWS Func: " & ex.Message, False)

                End Try
                Thread.Sleep(15000)
                Cursor.Current = Cursors.Default
            End If
            Try
                .Connect(FTPSettings.IPAddress)
            Catch ex As Exception
                Logger.Logit(ex.Message, False)
            End Try
            If .Connected Then
                Try
                    .Login(FTPSettings.UserName, FTPSettings.Password)
                    .PassiveTransfer = FTPSettings.UsePassive
                    ' Leaves the session in the archive root, which UploadToINEWS and
                    ' CreateINEWSPath treat as the base of every path.
                    .ChangeCurrentFolder(FTPSettings.ArchiveRootDir)
                Catch ex As Exception
                    If .Connected Then
                        .Disconnect()
                    End If
                    MsgBox(ex.Message)
                    Logger.Logit(ex.Message, False)
                    Return False
                End Try
            Else
                MsgBox("Cannot connect to: " & FTPSettings.IPAddress)
                MSG = "ConnectToINEWS Method Reports: Connection to iNEWS failed!"
                With Logger
                    .Logit(MSG, False)
                End With
                Return False
            End If

        End With
        Return True
    End Function
    ''' <summary>
    ''' Uploads one record into the folder the mode selects, creating the path when the server
    ''' reports no such directory. A hung send is retried once, a lost connection is reconnected up
    ''' to the configured limit, and a 451 rejection is saved locally and treated as done.
    ''' </summary>
    Private Sub UploadToINEWS(ByVal ArchiveRecord As RXLArchiveClass.RXLRecord, ByVal Mode As UploadModeEnum)
        ' Static, so it counts successful reconnects across every call for the life of the
        ' process; nothing shown resets it, and MaxRecoveryLogins therefore caps reconnects for
        ' the whole session.
        Static iAttempts As Integer = 0
        ' Read from the registry once, on the first call; the value is in milliseconds, is raised
        ' to at least 15, and is the pause after each successful send.
        Static RetryDelay = Convert.ToInt32(RegistryClass.GetReg(My.Application.Info.ProductName, "FTP", "DelayMilliseconds", "15"))
        If RetryDelay < 15 Then
            RetryDelay = 15
        End If

        Dim MSG As String = String.Empty

        ' Static, so it keeps the last good year, month and day; a record whose date cannot be
        ' parsed goes into the previous record's folder, and on the first call there is no
        ' previous value to fall back on.
        Static MonthDay As String
        Dim iTotalRetries As Integer = 0
        ' Each pass ends in Return or an exception, except after a successful reconnect, which
        ' repeats the pass for the same record. The loop only ends normally when the client is
        ' found disconnected.
        While iNEWSFTP.Connected

            Dim FullFolder As String = String.Empty, Qstring As String = String.Empty
            Dim year As String, mo As String, dy As String

            'Get the basic structural parts of the folder for both month-day and queue.
            Try
                ' RecordDate is read as four year digits, two month digits and two day digits.
                ' Under an English culture with short names, month "03" becomes "MAR". MonthDay
                ' joins year, month name and day, and the fallback slices it back into the
                ' year, a month name of any length and the day.
                year = ArchiveRecord.RecordDate.Substring(0, 4)
                mo = MonthName(ArchiveRecord.RecordDate.Substring(4, 2), Not rxl.UseLongMonthNames).ToUpper
                dy = ArchiveRecord.RecordDate.Substring(6, 2)
                MonthDay = year & mo & dy
            Catch ex As Exception
                year = MonthDay.Substring(0, 4)
                ' With long names, "2019MARCH05" has length 11, so the month is Substring(4, 5) =
                ' "MARCH" and the day is the last two characters, "05".
                mo = MonthDay.Substring(4, MonthDay.Length - 6)
                dy = MonthDay.Substring(MonthDay.Length - 2)

            End Try
            ' Used only by YearMonthDayQueue.
            Dim Queue As String = ArchiveRecord.iNEWSQueue


            'Select one of the required structure paths depending on the upload mode required
            Select Case Mode

                Case UploadModeEnum.SingleQueue
                    Qstring = ""


                Case UploadModeEnum.YearMonth
                    Qstring = year & "." & mo

                Case UploadModeEnum.YearMonthDay
                    Qstring = year & "." & mo & "." & dy

                Case UploadModeEnum.YearMonthDayQueue
                    Qstring = year & "." & mo & "." & dy & "." & Queue

                Case UploadModeEnum.Rolodex
                    Qstring = ArchiveRecord.RolodexLetter

            End Select

            FullFolder = FTPSettings.ArchiveRootDir
            ' SingleQueue leaves Qstring empty, so records go straight into the root.
            If Qstring.Length > 0 Then FullFolder &= "." & Qstring

            'Try to change to the required folder: full-folder

            If Not (iNEWSFTP.GetCurrentFolder.ToLower = FullFolder.ToLower) Then
                ' Compared case-insensitively against the current folder, so consecutive records
                ' bound for the same folder skip the folder change.
                Try
                    iNEWSFTP.ChangeCurrentFolder(FullFolder)
                Catch ex As Exception
                    If ex.Message.ToLower.Contains("no such directory") Then
                        Try
                            ' CreateINEWSPath finishes inside the last folder of the path, which
                            ' leaves the session where the send below expects it.
                            CreateINEWSPath(FTPSettings.ArchiveRootDir, Qstring)

                        Catch ex1 As Exception
                            MSG = "UploadToINews Method Reports: Cannot create iNEWS path [" & FullFolder & "]." & Environment.NewLine &
                                "    " & ex1.Message
                            Logger.Logit(MSG, False)
                            Throw New System.ArgumentException(MSG)
                        End Try
                        'If we get here, the folder has been created.
                    Else
                        MSG = "UploadToINews Method Reports: Error switching to folder: " & FullFolder.ToString & Environment.NewLine &
                              "    " & ex.Message
                        Logger.Logit(MSG, False)
                        Throw New System.ArgumentException(MSG)

                    End If
                End Try
                'At this point, the correct folder should be selected so we can upload the new record.
            End If
            Dim FTPAttempts As Integer = 0
            Do
                Try

                    ' Sends the record's NSMLRecord text as UTF-8 from memory, under a name made
                    ' of "nsml" and a new GUID so that no two uploads share a name.
                    Distribution.iNEWSFTP.SendFile(New IO.MemoryStream(System.Text.Encoding.UTF8.GetBytes(ArchiveRecord.NSMLRecord)), "nsml" & Guid.NewGuid.ToString)

                    FTPAttempts = 0
                    Threading.Thread.Sleep(RetryDelay)


                    Exit Do

                Catch ex As Exception


                    ' Raised without an inner "Stop", so DoDistribution drops the client and ends
                    ' the run with an error.
                    If ex.Message.ToLower.Contains("not a queue") Then

                        MSG = "The path " & FullFolder & " appears to be an iNEWS folder, not a queue!" & Environment.NewLine &
                              "    Records can only be placed in queues in iNEWS!"
                        Logger.Logit(MSG, False)
                        Throw New System.ArgumentException(MSG)
                    ElseIf ex.Message.Contains("451") Then ' The iNEWS FTP server has rejected the file!
                        SaveLostFile(ArchiveRecord)
                        iReject += 1
                        frmArcDist2.lblRejectCount.Text = iReject.ToString
                    Else

                        ' One retry of the same send after five seconds; a second failure moves on
                        ' to the reconnect logic.
                        If FTPAttempts < 1 Then
                            ' The story got hung, this will attempt to send it again
                            Logger.Logit("Retry Upload Record: " & ArchiveRecord.Recordnumber, False)
                            FTPAttempts += 1
                            Thread.Sleep(5000)
                            Continue Do
                        End If

                        MSG = "UploadToINews Method Reports: Upload Failed for record: " & ArchiveRecord.Recordnumber.ToString & Environment.NewLine &
                                  "    " & ex.Message
                        Logger.Logit(MSG, False)
                        ' After a successful reconnect the record that failed is sent again from
                        ' the top of the While.
                        If iAttempts < FTPSettings.MaxRecoveryLogins Then
                            'Try to reconnnect to the iNEWS server
                            Try
                                ' Errors from this disconnect are not handled further here; they
                                ' end the upload attempt with that error.
                                iNEWSFTP.Disconnect()

                            Catch ex1 As Exception
                                Logger.Logit("Error on Disconnect: " & ex1.Message, False)
                                Throw New Exception(ex1.Message, ex1.InnerException)
                            End Try

' Jump target for repeated attempts: with iTotalRetries allowed to reach 2, ConnectToINEWS is
' tried at most three times for this failure before the upload error is raised.
Reconnect:
                            Cursor.Current = Cursors.WaitCursor
                            Logger.Logit("Will try to reconnect to iNEWS in 15 seconds...", False)
                            Thread.Sleep(1000)

                            Cursor.Current = Cursors.Default

                            Try
                                If Not (ConnectToINEWS(FTPSettings)) Then
                                    Logger.Logit("Unable to reconnect to iNEWS", False)
                                    If iTotalRetries < 2 Then

                                        iTotalRetries += 1
                                        GoTo Reconnect
                                    Else
                                        Logger.Logit((iTotalRetries + 1).ToString & " Retries after reconnection to iNEWS failed!", False)
                                        Throw New System.ArgumentException(MSG)
                                    End If

                                Else
                                    ' A new connection starts in the archive root, so Continue
                                    ' While rebuilds the folder path and sends the same record
                                    ' again.
                                    iAttempts += 1
                                    Continue While
                                End If

                            Catch ex1 As Exception
                                Logger.Logit("Failure to relogon: " & ex1.Message, False)
                                Throw New Exception(ex1.Message, ex1.InnerException)
                            End Try

                        Else 'iAttempts > Max Recovery logins

                            ' The inner "Stop" makes DoDistribution end the run without showing
                            ' any further retry.
                            Throw New System.Exception("Max Recovery Logins (" & FTPSettings.MaxRecoveryLogins.ToString & ") Exceeded!",
                                               New Exception("Stop"))

                        End If

                    End If
                End Try
                ' Reached after a 451 rejection has been handled; the send is not retried.
                Exit Do

            Loop

            Return

        End While

        ' Reached only when the client is already disconnected at the While check, either on entry
        ' or after a failed pass.
        MSG = "UploadToINews Method Reports: Lost connection with iNEWS!"
        Logger.Logit(MSG, False)
        Throw New System.ArgumentException(MSG)

    End Sub
    ''' <summary>
    ''' Splits the dotted path and, starting from the archive root, enters or creates each part in
    ''' turn: all but the last as folders and the last as a queue. For 2019.MAR.05 this makes folder
    ''' 2019, then all twelve month folders via MakeAllMonths, then queue 05 inside MAR.
    ''' </summary>
    Private Function CreateINEWSPath(ByVal ArchiveRoot As String, ByVal Path As String) As Boolean


        Dim ArchivePath() As String = Path.Split(".")
        Dim FolderIndex As Integer = 0
        Dim LastFolder As Integer = ArchivePath.Length - 1
        Dim MSG As String = String.Empty

        'Ensure we start in the root before we start making folders
        If Not (iNEWSFTP.GetCurrentFolder.ToLower = ArchiveRoot.ToLower) Then
            Try
                iNEWSFTP.ChangeCurrentFolder(ArchiveRoot)
            Catch ex As Exception
                MSG = "Error returning to: " & ArchiveRoot & "!" & Environment.NewLine & ex.Message
                Logger.Logit(MSG, False)
                Throw New System.ArgumentException(MSG)

            End Try
        End If

        For Each folder As String In ArchivePath
            If FolderIndex < LastFolder Then
                Try
                    NewFolder(folder, FolderType.Directory)
                Catch ex As Exception
                    Logger.Logit(ex.Message, False)
                    Throw New System.ArgumentException(ex.Message)

                End Try

            Else
                Try
                    NewFolder(folder, FolderType.Queue)
                Catch ex As Exception
                    Logger.Logit(ex.Message, False)
                    Throw New System.ArgumentException(ex.Message)
                End Try

            End If
            FolderIndex += 1
        Next
        Return True

    End Function

    ''' <summary>
    ''' Compares case-insensitively against both the short and the long month names of the current
    ''' culture, so "mar" and "March" both match.
    ''' </summary>
    Private Function IsMonth(ByVal Text As String) As Boolean
        'routine to check if a string represents a month name.
        For x As Integer = 1 To 12
            If Text.ToUpper = MonthName(x, True).ToUpper OrElse Text.ToUpper = MonthName(x, False).ToUpper Then Return True
        Next
        Return False
    End Function


    ''' <summary>
    ''' A month name hands off to MakeAllMonths so that all twelve months are made together. Any
    ''' other name is entered if it exists and created with the FolderKind prefix only when the
    ''' server reports no such directory, so in both cases the session ends inside the named folder
    ''' or queue.
    ''' </summary>
    Private Function NewFolder(ByVal FolderName As String, ByVal DorQ As FolderType) As Boolean
        'routine to generate a new iNEWS folder or queue on demand
        Dim MSG As String
        If IsMonth(FolderName) Then

            'Is the folder name a month?
            Try
                Return MakeAllMonths(FolderName, DorQ)
            Catch ex As Exception
                ' The specific cause has already been logged inside MakeAllMonths; the caller only
                ' receives this general message.
                Throw New ArgumentException("error(s) creating all month folders")
            End Try
        Else
            MSG = String.Empty

            Try


                iNEWSFTP.ChangeCurrentFolder("." & FolderName)
            Catch ex As Exception

                If (ex.Message.ToLower.Contains("no such directory")) Then
                    Try
                        iNEWSFTP.CreateFolder(FolderKind(DorQ) & FolderName)
                        iNEWSFTP.ChangeCurrentFolder("." & FolderName)
                    Catch ex1 As Exception
                        MSG = "Cannot create specified folder [" & FolderName & "]." & Environment.NewLine & ex1.Message
                        Logger.Logit(MSG, False)
                        Throw New System.ArgumentException(MSG)
                    End Try


                Else
                    MSG = "Cannot change to specified folder [" & FolderName & "]." & Environment.NewLine & ex.Message
                    Logger.Logit(MSG, False)
                    Throw New System.ArgumentException(MSG)
                End If
            End Try
            Return True

        End If
    End Function
    ''' <summary>
    ''' For each month name in the current style, it tries to enter the folder from the starting
    ''' folder and creates it, with the same kind, only on a no such directory reply. After each
    ''' month it returns to the start. It finally enters the requested month, so the calling loop
    ''' continues below it.
    ''' </summary>
    Private Function MakeAllMonths(ByVal FirstFolderName As String, ByVal DorQ As FolderType) As Boolean
        'This subroutine creates three-letter folders and three-letter queues for every month of the current year based on the folder from which it was called.
        'It does this by first determining if an existing month-three letter folder exists, and if not, creates it.  Upon finding an existing month-three letter folder it finds the name 
        'of the previous folder and creates a three-letter queue matching to the folder name for the named month.

        Dim MSG As String = String.Empty
        ' The full path of the starting folder is saved so that each month check can return to it
        ' directly.
        Dim rootfolder As String = iNEWSFTP.GetCurrentFolder
        For x As Integer = 1 To 12
            'Iterate x as folder creation index number
            Dim thismonth As String = MonthName(x, Not rxl.UseLongMonthNames).ToUpper
            Try
                'Try to step into a folder named like the current month
                iNEWSFTP.ChangeCurrentFolder("." & thismonth)
                'Go back to where started
                iNEWSFTP.ChangeCurrentFolder(rootfolder)
            Catch ex As Exception
                If (ex.Message.ToLower.Contains("no such directory")) Then
                    Try
                        iNEWSFTP.CreateFolder(FolderKind(DorQ) & thismonth) 'Named Folder or Q does not exist, create it.

                        iNEWSFTP.ChangeCurrentFolder(rootfolder)


                    Catch ex1 As Exception
                        MSG = "Cannot create specified folder [" & thismonth & "]." & Environment.NewLine & ex1.Message
                        Logger.Logit(MSG, False)
                        Throw New System.ArgumentException(MSG)

                    End Try
                Else
                    MSG = "Cannot change to specified folder [" & thismonth & "]." & Environment.NewLine & ex.Message
                    Logger.Logit(MSG, False)
                    Throw New System.ArgumentException(MSG)

                End If
            End Try

        Next
        ' The requested month is entered last because CreateINEWSPath creates the next part of the
        ' path inside the current folder.
        iNEWSFTP.ChangeCurrentFolder("." & FirstFolderName)
        Return True

    End Function
    ''' <summary>
    ''' Converts a rolling average of up to 150 upload times, in milliseconds, into records per
    ''' minute: an average of 400 ms gives 60000 \ 400 = 150.
    ''' </summary>
    Private Function CalcRPM(ByVal Milliseconds As Integer) As Integer
        Static msarray(0) As Integer
        Static Head As Integer = 0

        If msarray.Length < 150 Then
            ' The array grows one slot per call until it holds 150 samples: at Head 149 its length
            ' of 149 becomes 150, Head then wraps to 0, and from then on the oldest sample is
            ' overwritten in a ring.
            ReDim Preserve msarray(Head)
        End If
        msarray(Head) = Milliseconds
        Head += 1
        If Head > 149 Then
            Head = 0
        End If

        Return 60000 \ CInt(msarray.Average)
    End Function

    ''' <summary>
    ''' Appends a marker line with the record number and date, followed by the NSML text, to
    ''' LostFiles.rxl in the application folder, creating the file on first use.
    ''' </summary>
    Private Sub SaveLostFile(ByVal ArchiveRecord As RXLArchiveClass.RXLRecord)
        Dim path As String = My.Application.Info.DirectoryPath
        Dim f As String = IO.Path.Combine(path, "LostFiles.rxl")

        Dim s As String = vbCrLf & "<RecordNumber=" & ArchiveRecord.Recordnumber.ToString & " RecordDate=" & ArchiveRecord.RecordDate & "/>" & vbCrLf & ArchiveRecord.NSMLRecord

        My.Computer.FileSystem.WriteAllText(f, s & Environment.NewLine, True)
        Logger.Logit("iNEWS Rejected Record: " & ArchiveRecord.Recordnumber, False)

    End Sub
    ''' <summary>
    ''' Keeps the text of the latest server reply in LastFTPReply.
    ''' </summary>
    Private Sub iNEWSFTP_ReplyReceived(sender As Object, e As Xceed.Ftp.ReplyReceivedEventArgs) Handles iNEWSFTP.ReplyReceived
        LastFTPReply = e.Reply.Message

    End Sub


End Module

Imports System.IO
Imports Galritra

Public Class RunTests
    ''' <summary>What the message boxes of the last run said.</summary>
    Private Shared Said As String

    ''' <summary>
    ''' Calls DoDistribution with throwaway labels and a progress bar, and answers every message box
    ''' with OK. It returns the completion flags and leaves the box texts in Said, so a test can
    ''' check what the user was told.
    ''' </summary>
    Private Shared Function Run(Mode As Distribution.UploadModeEnum, ParamArray Files() As String) As Distribution.ConversionCompletionFlags
        Dim count As New Label()
        Dim rpm As New ToolStripStatusLabel()
        Dim progress As New ProgressBar()
        Dim result As Distribution.ConversionCompletionFlags
        ' The result is assigned inside the lambda because Answering takes only an Action. Files
        ' become FileInfo objects in the order given, and that is the order DoDistribution
        ' receives them.
        Dim saidNow As List(Of String) = Answering({DialogResult.OK}, Sub() result = Distribution.DoDistribution(Files.Select(Function(f) New FileInfo(f)).ToArray(), Mode, count, rpm, progress))
        ' Texts are joined with line feeds, so Assert.Contains on Said matches any box of this
        ' run. Each call overwrites what the previous run said.
        Said = String.Join(vbLf, saidNow)
        Return result
    End Function

    <Fact>
    Public Sub WholeRunPutsEveryStoryOfEveryFileInItsMonthQueue()
        FreshStart()
        Dim folder As String = NewFolder()
        ' a.rxl has dates in JAN, JAN and MAR 2024. b.rxl adds one in DEC 2023 and another in JAN
        ' 2024, so the JAN queue must collect stories from both files.
        Dim first As String = WriteRxl(folder, "a.rxl", Record("20240105", "SHOW", "A", Story("a0")), Record("20240131", "SHOW", "B", Story("a1")), Record("20240302", "NEWS", "C", Story("a2")))
        Dim second As String = WriteRxl(folder, "b.rxl", Record("20231230", "NEWS", "D", Story("b0")), Record("20240106", "SHOW", "E", Story("b1")))

        Dim count As New Label()
        Dim rpm As New ToolStripStatusLabel()
        Dim progress As New ProgressBar()
        Dim result As Distribution.ConversionCompletionFlags
        ' Assert.Empty on the box texts means a clean run must raise no message box at all.
        Assert.Empty(Answering({DialogResult.OK}, Sub() result = Distribution.DoDistribution({New FileInfo(first), New FileInfo(second)}, Distribution.UploadModeEnum.YearMonth, count, rpm, progress)))

        Assert.Equal(Distribution.ConversionCompletionFlags.ConversionComplete, result)
        Assert.Equal(100, progress.Value)
        ' The expected 2 equals the number of files given, not the five records.
        Assert.Equal("2", count.Text)
        ' Only the shape of the RPM text is checked, since the rate depends on timing. The pattern
        ' allows thousands separators.
        Assert.Matches("^RPM: [0-9,]+$", rpm.Text)

        ' Stories sorts the texts, so the expected arrays are in sorted order, not upload order.
        Assert.Equal({Story("a0"), Story("a1"), Story("b1")}, Stories("ROOT.2024.JAN"))
        Assert.Equal({Story("a2")}, Stories("ROOT.2024.MAR"))
        Assert.Equal({Story("b0")}, Stories("ROOT.2023.DEC"))
        ' A completed run must leave no recovery indicated.
        Assert.False(Distribution.Recovery.RecoveryIndicated)
    End Sub

    <Fact>
    Public Sub EachLayoutPutsTheStoryInItsFolderPath()
        ' Each case gives the dot path its mode should use. DATE 20240105 yields 2024, JAN or
        ' JANUARY, and 05. Queue LATE.NEWS becomes the single level LATE-NEWS. Rolodex uses the
        ' letter K.
        Dim cases = New(Mode As Distribution.UploadModeEnum, FullNames As Boolean, Queue As String)() {
            (Distribution.UploadModeEnum.SingleQueue, False, "ROOT"),
            (Distribution.UploadModeEnum.YearMonth, False, "ROOT.2024.JAN"),
            (Distribution.UploadModeEnum.YearMonth, True, "ROOT.2024.JANUARY"),
            (Distribution.UploadModeEnum.YearMonthDay, False, "ROOT.2024.JAN.05"),
            (Distribution.UploadModeEnum.YearMonthDayQueue, False, "ROOT.2024.JAN.05.LATE-NEWS"),
            (Distribution.UploadModeEnum.Rolodex, False, "ROOT.K")}
        For Each c In cases
            ' Only SingleQueue writes straight into ROOT, so only that case marks ROOT as a queue.
            ' FreshStart wipes the registry, so the month-name flag is saved after it.
            FreshStart(RootIsQueue:=c.Mode = Distribution.UploadModeEnum.SingleQueue)
            RegistryClass.SetReg(Galritra.My.Application.Info.ProductName, "Startup", "UseFullMonthnames", c.FullNames.ToString())
            Dim file As String = WriteRxl(NewFolder(), "day.rxl", Record("20240105", "LATE.NEWS", "K", Story("one")), Record("20240105", "LATE.NEWS", "K", Story("two")))

            Assert.Equal(Distribution.ConversionCompletionFlags.ConversionComplete, Run(c.Mode, file))

            Assert.Equal({Story("one"), Story("two")}, Stories(c.Queue))
            Assert.True(IsQueue(c.Queue), c.Queue)
            ' Every path longer than 10 characters (for example ROOT.2024.JAN, 13) must have a
            ' parent that is a plain folder, not a queue. ROOT (4) and ROOT.K (6) have no such
            ' parent to check.
            If c.Queue.Length > 10 Then Assert.False(IsQueue(c.Queue.Substring(0, c.Queue.LastIndexOf("."c))))
        Next
    End Sub

    <Fact>
    Public Sub TheFirstStoryOfAMonthMakesAllTwelveMonthsOfItsKind()
        ' The months are listed alphabetically because SubFolders sorts names. All twelve are
        ' expected from a single July record.
        Dim months() As String = {"APR", "AUG", "DEC", "FEB", "JAN", "JUL", "JUN", "MAR", "MAY", "NOV", "OCT", "SEP"}
        FreshStart()
        ' The run's result is ignored here; only the tree left on the server is checked.
        Run(Distribution.UploadModeEnum.YearMonth, WriteRxl(NewFolder(), "m.rxl", Record("20240705", "Q", "A", Story("1")), Record("20240705", "Q", "A", Story("2"))))
        Assert.Equal(months, SubFolders("ROOT.2024"))
        ' In YearMonth mode every month folder is made a queue, not only JUL.
        Assert.True(months.All(Function(m) IsQueue("ROOT.2024." & m)))

        FreshStart()
        Run(Distribution.UploadModeEnum.YearMonthDay, WriteRxl(NewFolder(), "m.rxl", Record("20240705", "Q", "A", Story("1")), Record("20240705", "Q", "A", Story("2"))))
        Assert.Equal(months, SubFolders("ROOT.2024"))
        ' In YearMonthDay mode the months stay plain folders, and the only day created is 05 under
        ' JUL.
        Assert.True(months.All(Function(m) Not IsQueue("ROOT.2024." & m)))
        Assert.Equal({"05"}, SubFolders("ROOT.2024.JUL"))
    End Sub

    <Fact>
    Public Sub AStoryTheServerRejectsGoesToLostFilesAndTheRunGoesOn()
        FreshStart()
        ' The middle story lacks its closing p tag. WriteRxl escapes it, so the .rxl itself stays
        ' well-formed and the story reaches the server, which is expected to refuse it.
        Dim file As String = WriteRxl(NewFolder(), "r.rxl", Record("20240105", "Q", "A", Story("kept")), Record("20240105", "Q", "A", "<nsml><p>broken</nsml>"), Record("20240105", "Q", "A", Story("also kept")))
        Try
            Assert.Equal(Distribution.ConversionCompletionFlags.ConversionComplete, Run(Distribution.UploadModeEnum.YearMonth, file))

            ' Sorting puts "also kept" first, and the broken story must be absent.
            Assert.Equal({Story("also kept"), Story("kept")}, Stories("ROOT.2024.JAN"))
            Dim lost As String = IO.File.ReadAllText(Path.Combine(ProgramFolder, "LostFiles.rxl"))
            ' The lost-files entry carries the record number (1, counting from 0 as WriteRxl does)
            ' and the date, followed by the raw story.
            Assert.Contains("<RecordNumber=1 RecordDate=20240105/>", lost)
            Assert.Contains("<nsml><p>broken</nsml>", lost)
            ' The reject count is read from the default main-window instance. CloseMainWindow in
            ' the Finally drops that instance so it does not reach later tests.
            Assert.Equal("1", Galritra.My.MyProject.Forms.frmArcDist2.lblRejectCount.Text)
            Assert.Equal(Drawing.Color.Red, Galritra.My.MyProject.Forms.frmArcDist2.lblRejectCount.ForeColor)
        Finally
            CloseMainWindow()
        End Try
    End Sub

    ''' <summary>
    ''' Leaves the recovery point that a program stopped after reading Records records of File leaves
    ''' behind, with Yes answered to resume at the next start.
    ''' </summary>
    Private Shared Sub StoppedAfter(File As String, Records As Integer)
        ' The archive becomes the shared Distribution.rxl, and its Offset and RecordCount after
        ' the reads are the resume point. With Records = 2, records 0 and 1 count as read.
        Distribution.rxl = New RXLArchiveClass(File)
        For i As Integer = 1 To Records
            Distribution.rxl.GetRecord()
        Next
        With Distribution.Recovery
            .Filename = New FileInfo(File)
            .Offset = Distribution.rxl.Offset
            .RecordNumber = Distribution.rxl.RecordCount
            .RecoveryIndicated = True
            ' The failed-resume test sets PendingRecovery again before it retries.
            .PendingRecovery = True
        End With
    End Sub

    <Fact>
    Public Sub AResumedRunStartsAfterTheLastRecordReadAndSendsTheNextFilesWhole()
        FreshStart()
        Dim folder As String = NewFolder()
        Dim file As String = WriteRxl(folder, "r.rxl", Record("20240105", "Q", "A", Story("0")), Record("20240105", "Q", "A", Story("1")),
                                      Record("20240105", "Q", "A", Story("2")), Record("20240105", "Q", "A", Story("3")))
        Dim other As String = WriteRxl(folder, "s.rxl", Record("20240106", "Q", "A", Story("s0")), Record("20240106", "Q", "A", Story("s1")))
        RegistryClass.SetReg(Galritra.My.Application.Info.ProductName, "Startup", "UseFullMonthnames", "True")
        ' Two of four records count as read, so only stories 2 and 3 of r.rxl are expected,
        ' followed by all of s.rxl.
        StoppedAfter(file, 2)

        Assert.Equal(Distribution.ConversionCompletionFlags.ConversionComplete, Run(Distribution.UploadModeEnum.YearMonth, file, other))

        ' Full month names are on, so the month level is JANUARY.
        Assert.Equal({Story("2"), Story("3"), Story("s0"), Story("s1")}, Stories("ROOT.2024.JANUARY"))
    End Sub

    <Fact>
    Public Sub AFailedResumeKeepsItsFileAndTheStoryThatFailedIsSentWhenItResumes()
        FreshStart()
        ' MAR exists only as a plain folder with no queue marker, so record 2, dated March, cannot
        ' be sent there.
        Directory.CreateDirectory(Path.Combine(ServerFolder, "ROOT", "2024", "MAR"))
        Dim folder As String = NewFolder()
        Dim file As String = WriteRxl(folder, "r.rxl", Record("20240105", "Q", "A", Story("0")), Record("20240105", "Q", "A", Story("1")),
                                      Record("20240305", "Q", "A", Story("2")), Record("20240105", "Q", "A", Story("3")))
        Dim selected As String = WriteRxl(folder, "s.rxl", Record("20240106", "Q", "A", Story("s0")), Record("20240106", "Q", "A", Story("s1")))
        ' Only record 0 counts as read, so the resume starts at record 1.
        StoppedAfter(file, 1)
        ' The user then selects another file.

        Assert.Equal(Distribution.ConversionCompletionFlags.ConversionCancelledByError, Run(Distribution.UploadModeEnum.YearMonth, selected))
        ' The failure can only come from r.rxl's March record. s.rxl's January dates would never
        ' reach MAR, so the pending recovery is what ran.
        Assert.Contains("not a queue", Said)
        ' Recovery still names r.rxl rather than the selected file, so the failed resume can be
        ' retried.
        Assert.Equal(file, Distribution.Recovery.Filename.FullName)

        ' Marking MAR as a queue removes the cause. PendingRecovery is then set again, as a user's
        ' Yes would.
        IO.File.WriteAllText(Path.Combine(ServerFolder, "ROOT", "2024", "MAR", FtpServer.QueueMarker), "")
        Distribution.Recovery.PendingRecovery = True
        Assert.Equal(Distribution.ConversionCompletionFlags.ConversionComplete, Run(Distribution.UploadModeEnum.YearMonth, file))
        ' Story 0 counted as read before the stop and never appears. Stories 1 and 3 reach JAN,
        ' and story 2, which failed before, now reaches MAR.
        Assert.Equal({Story("1"), Story("3")}, Stories("ROOT.2024.JAN"))
        Assert.Equal({Story("2")}, Stories("ROOT.2024.MAR"))
    End Sub

    <Fact>
    Public Sub SampleModeSendsAtMostTwoStoriesADate()
        FreshStart()
        ' This is set after FreshStart, which resets it to False.
        Distribution.YMSampleMode = True
        Dim file As String = WriteRxl(NewFolder(), "s.rxl", Record("20240105", "Q", "A", Story("1")), Record("20240105", "Q", "A", Story("2")),
                                      Record("20240105", "Q", "A", Story("3")), Record("20240106", "Q", "A", Story("4")))

        Assert.Equal(Distribution.ConversionCompletionFlags.ConversionComplete, Run(Distribution.UploadModeEnum.YearMonthDay, file))

        ' Of three stories dated 20240105 only the first two are sent; the single 20240106 story
        ' passes.
        Assert.Equal({Story("1"), Story("2")}, Stories("ROOT.2024.JAN.05"))
        Assert.Equal({Story("4")}, Stories("ROOT.2024.JAN.06"))
    End Sub

    <Fact>
    Public Sub FailedRunsAreLoggedAndGoWorksOnceTheCauseIsPutRight()
        Dim errorLog As String = Path.Combine(ProgramFolder, "ArcDistError.log")
        ' Each call writes a fresh valid two-record file in a new folder, because every FreshStart
        ' deletes the test folders.
        Dim good As Func(Of String) = Function() WriteRxl(NewFolder(), "g.rxl", Record("20240105", "Q", "A", Story("1")), Record("20240105", "Q", "A", Story("2")))

        FreshStart()
        ' Only the shared settings object gets the wrong password; nothing is saved.
        Distribution.FTPSettings.Password = "wrong"
        ' A refused login returns NoErrors, not a cancel flag. The 530 reply is both shown and
        ' logged.
        Assert.Equal(Distribution.ConversionCompletionFlags.NoErrors, Run(Distribution.UploadModeEnum.YearMonth, good()))
        Assert.Contains("530", Said)
        Assert.Contains("530", IO.File.ReadAllText(errorLog))

        FreshStart()
        Dim bad As String = Path.Combine(NewFolder(), "bad.rxl")
        ' Replacing the escaped opening tag before "1" with a raw <p> leaves that record's XML
        ' unbalanced. The second story, "2", is untouched.
        IO.File.WriteAllText(bad, IO.File.ReadAllText(good()).Replace("&lt;p&gt;1", "<p>1"))
        Assert.Equal(Distribution.ConversionCompletionFlags.ConversionCancelledByError, Run(Distribution.UploadModeEnum.YearMonth, bad))
        Assert.Contains("BadXMLRecord.log", Said)
        Assert.Contains("XML will not load", IO.File.ReadAllText(errorLog))
        ' The bad record text, raw <p> included, is kept in BadXMLRecord.log.
        Assert.Contains("<p>1", IO.File.ReadAllText(Path.Combine(ProgramFolder, "BadXMLRecord.log")))
        Dim lineFeeds As String = Path.Combine(NewFolder(), "lf.rxl")
        ' Turning every CRLF into a bare LF is expected to fail the same way and point to
        ' BadXMLRecord.log.
        IO.File.WriteAllText(lineFeeds, IO.File.ReadAllText(good()).Replace(vbCrLf, vbLf))
        Assert.Equal(Distribution.ConversionCompletionFlags.ConversionCancelledByError, Run(Distribution.UploadModeEnum.YearMonth, lineFeeds))
        Assert.Contains("BadXMLRecord.log", Said)

        FreshStart()
        Dim file As String = good()
        ' ROOT is left a plain folder, so SingleQueue, which writes into ROOT itself, is
        ' cancelled.
        Assert.Equal(Distribution.ConversionCompletionFlags.ConversionCancelledByError, Run(Distribution.UploadModeEnum.SingleQueue, file))
        Assert.Contains("not a queue", Said)
        Assert.Contains("not a queue", IO.File.ReadAllText(errorLog))
        ' Putting the queue marker in ROOT removes the cause, and the same file then goes through.
        IO.File.WriteAllText(Path.Combine(ServerFolder, "ROOT", FtpServer.QueueMarker), "")

        Assert.Equal(Distribution.ConversionCompletionFlags.ConversionComplete, Run(Distribution.UploadModeEnum.SingleQueue, file))
        Assert.Equal({Story("1"), Story("2")}, Stories("ROOT"))
    End Sub
End Class

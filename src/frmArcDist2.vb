''' <summary>
''' Main window of the archive distribution tool. On load it restores window position, sample mode,
''' the chosen folder, the upload mode and the month-name option through GetReg, and each later
''' change is written back with SetReg. The radio buttons and the month-name checkbox share
''' UploadMode and rxl.UseLongMonthNames, which MakeTreeExample reads to draw a preview of the
''' destination folder path. The Go button collects the selected files for
''' Distribution.DoDistribution and acts as Cancel while a run is in progress. When shown, it checks
''' that it can write to the program folder and offers to resume an unfinished run; closing saves
''' position, stops FTP and ends the process.
''' </summary>
Public Class frmArcDist2

    ''' <summary>
    ''' Saves the position only when the form is not minimized and the tests below pass, then ends
    ''' the whole process whatever happened.
    ''' </summary>
    Private Sub frmArcDist2_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        'Get the current location of the frm

        If Not Me.WindowState = FormWindowState.Minimized Then
            Dim Screens As Screen() = Screen.AllScreens

            Dim TotalWidth As Integer = 0

            ' TotalWidth is the sum of all screen widths, whatever their arrangement, and serves
            ' as the right-hand limit for the saved position.
            For i As Integer = 0 To Screens.Length - 1
                TotalWidth += Screens(i).Bounds.Width
            Next

            ' The vertical test uses only the primary screen's height, while the horizontal test
            ' uses the left edge and the summed width of all screens. With two 1920-wide screens,
            ' TotalWidth is 3840. A 400-wide form at Left 3700 gives 3700 + 200, which is not below
            ' 3840, so nothing is saved.
            If Me.Top > -1 Then
                If Me.Top + (Me.Height \ 2) < My.Computer.Screen.Bounds.Height Then
                    ' Compared with the virtual screen's left edge, so a form on a monitor left of
                    ' the primary one, with a negative Left, still passes this test.
                    If Me.Left >= SystemInformation.VirtualScreen.Left Then
                        If Me.Left + (Me.Width \ 2) < TotalWidth Then
                            'We know that there is at least one screen out there and the top left corner of the form will be immediately visible...Save these things..
                            SetReg(My.Application.Info.ProductName, "Startup", "Top", Me.Top)
                            SetReg(My.Application.Info.ProductName, "Startup", "Left", Me.Left)
                        End If
                    End If
                End If
            End If
        End If

        ' Errors from KillFTP are swallowed so that the End statement below always runs.
        Try
            KillFTP(True)
        Catch
            'N/A
        End Try

        End 'We need to shutdown this entire application...as it will be entirely shared across the DLLs due to their global nature.

    End Sub

    Private Sub frmArcDist2_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The stored or default values are assigned straight to Top and Left, so each must convert
        ' to an Integer; the default of "1" places the form near the top-left corner on first run.
        Me.Top = GetReg(My.Application.Info.ProductName, "Startup", "Top", "1")
        Me.Left = GetReg(My.Application.Info.ProductName, "Startup", "Left", "1")
        ' CBool accepts "True"/"False" or numeric text; any other stored value throws here.
        YMSampleMode = CBool(GetReg(My.Application.Info.ProductName, "Startup", "SampleMode", "False"))
        If YMSampleMode Then
            tsSampler.Text = "Sample Mode ON!"
        End If

        'Set Paths
        Dim Path As String = GetReg(My.Application.Info.ProductName, "Startup", "Path", My.Computer.FileSystem.SpecialDirectories.Desktop)
        fldArcDist2.SelectNode(Path, True, True)

        ' Setting a radio's Checked raises its CheckedChanged only if it was not already checked;
        ' that handler stores the mode again, draws the example tree and sets
        ' chkFullMonthNames.Enabled. A stored value outside these five cases leaves every radio as
        ' designed.
        UploadMode = CInt(GetReg(My.Application.Info.ProductName, "Startup", "UploadMode", UploadModeEnum.YearMonth))

        Select Case UploadMode
            Case UploadModeEnum.SingleQueue
                radSingleQueue.Checked = True
            Case UploadModeEnum.YearMonth
                radYearMonth.Checked = True
            Case UploadModeEnum.YearMonthDay
                radYearMonthDay.Checked = True
            Case UploadModeEnum.YearMonthDayQueue
                radYearMonthDayQueue.Checked = True
            Case UploadModeEnum.Rolodex
                radRolodex.Checked = True
        End Select

        ' Any example tree drawn by the radio events above used the earlier rxl setting. The
        ' checkbox event redraws it only if the checked state changes, so rxl is set again on the
        ' next line for the case where no event fires.
        chkFullMonthNames.Checked = CBool(GetReg(My.Application.Info.ProductName, "Startup", "UseFullMonthnames", "false"))
        rxl.UseLongMonthNames = chkFullMonthNames.Checked

        ShowFTPSettings()
    End Sub

    ''' <summary>
    ''' Shown runs after the window is visible, so both prompts appear over a drawn form;
    ''' CheckForAdminAccess ends the process on failure before recovery is offered.
    ''' </summary>
    Private Sub frmArcDist2_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        CheckForAdminAccess()
        CheckIfRecoveryRequired()
    End Sub

    ''' <summary>
    ''' Labels and the example tree are refreshed after the dialog because ArchiveRootDir feeds
    ''' both.
    ''' </summary>
    Private Sub btnFTPSettings_Click(sender As Object, e As EventArgs) Handles btnFTPSettings.Click
        DoFTPSettings()
        ShowFTPSettings()

        MakeTreeExample(UploadMode)
    End Sub

    Private Sub FTPSettingsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FTPSettingsToolStripMenuItem.Click
        DoFTPSettings()
        ShowFTPSettings()
        MakeTreeExample(UploadMode)
    End Sub

    ''' <summary>
    ''' ShowDialog blocks until the dialog closes. Disposing the default instance means the next
    ''' access to frmFTPSettings creates a new form.
    ''' </summary>
    Private Sub DoFTPSettings()
        frmFTPSettings.ShowDialog(Me)
        frmFTPSettings.Dispose()
    End Sub

    ''' <summary>
    ''' The clicked folder becomes the start folder read back in Load.
    ''' </summary>
    Private Sub fldArcDist2_NodeClick(sender As Object, e As LogicNP.FolderViewControl.FolderViewEventArgs) Handles fldArcDist2.NodeClick
        SetReg(My.Application.Info.ProductName, "Startup", "Path", e.Node.Path)
    End Sub

    ''' <summary>
    ''' None of the radio handlers tests Checked, so each also runs when its button is cleared. The
    ''' mode left in UploadMode and in the store is whichever handler runs last.
    ''' </summary>
    Private Sub radSingleQueue_CheckedChanged(sender As Object, e As EventArgs) Handles radSingleQueue.CheckedChanged
        SetReg(My.Application.Info.ProductName, "Startup", "UploadMode", UploadModeEnum.SingleQueue)
        MakeTreeExample(UploadModeEnum.SingleQueue)
        ' The month-name option only affects modes with a month level, so it is disabled for
        ' SingleQueue and Rolodex.
        chkFullMonthNames.Enabled = False
        UploadMode = UploadModeEnum.SingleQueue
    End Sub

    Private Sub radYearMonth_CheckedChanged(sender As Object, e As EventArgs) Handles radYearMonth.CheckedChanged
        SetReg(My.Application.Info.ProductName, "Startup", "UploadMode", UploadModeEnum.YearMonth)
        MakeTreeExample(UploadModeEnum.YearMonth)
        chkFullMonthNames.Enabled = True
        UploadMode = UploadModeEnum.YearMonth

    End Sub

    Private Sub radYearMonthDay_CheckedChanged(sender As Object, e As EventArgs) Handles radYearMonthDay.CheckedChanged
        SetReg(My.Application.Info.ProductName, "Startup", "UploadMode", UploadModeEnum.YearMonthDay)
        MakeTreeExample(UploadModeEnum.YearMonthDay)
        chkFullMonthNames.Enabled = True
        UploadMode = UploadModeEnum.YearMonthDay
    End Sub

    Private Sub radYearMonthDayQueue_CheckedChanged(sender As Object, e As EventArgs) Handles radYearMonthDayQueue.CheckedChanged
        SetReg(My.Application.Info.ProductName, "Startup", "UploadMode", UploadModeEnum.YearMonthDayQueue)
        MakeTreeExample(UploadModeEnum.YearMonthDayQueue)
        chkFullMonthNames.Enabled = True
        UploadMode = UploadModeEnum.YearMonthDayQueue
    End Sub

    Private Sub radRolodex_CheckedChanged(sender As Object, e As EventArgs) Handles radRolodex.CheckedChanged
        SetReg(My.Application.Info.ProductName, "Startup", "UploadMode", UploadModeEnum.Rolodex)
        MakeTreeExample(UploadModeEnum.Rolodex)
        chkFullMonthNames.Enabled = False
        UploadMode = UploadModeEnum.Rolodex
    End Sub

    ''' <summary>
    ''' The button text doubles as the run state. The Cancel branch is reached only when a click
    ''' arrives while the text reads "Cancel", before DoDistribution has returned.
    ''' </summary>
    Private Sub btnGo_Click(sender As Object, e As EventArgs) Handles btnGo.Click
        'Look at the listview and see how many files we have to process
        If btnGo.Text = "Go" Then
            'We need to collect all files that are checked
            EnableFormControls = False
            ' A view holding exactly one file has it selected automatically, so it can be sent
            ' without a manual pick.
            If flvArcDist2.ItemCount = 1 Then
                flvArcDist2.SelectItems(LogicNP.FileViewControl.SelectTypes.All)
            End If

            'Archive distribution
            If flvArcDist2.SelectedCount > 0 Then
                ' The array is sized to SelectedCount, and the loop fills indexes 0 to
                ' SelectedCount - 1 in selection order.
                Dim FileArray(0 To flvArcDist2.SelectedCount - 1) As System.IO.FileInfo
                Dim counter As Integer = 0
                btnGo.Text = "Cancel"
                For Each litm As LogicNP.FileViewControl.ListItem In flvArcDist2.SelectedItems
                    FileArray(counter) = New System.IO.FileInfo(litm.Path)
                    counter += 1
                Next
                lblFileCount.Text = "0"

                ' DoDistribution receives the count label, the first status-strip item and the
                ' progress bar to update during the run. The cancel flag is cleared once it
                ' returns, so the next run does not stop at once.
                Dim CompletionFlag As Distribution.ConversionCompletionFlags = Distribution.DoDistribution(FileArray, UploadMode, lblFileCount, CType(statArcDist2.Items(0), ToolStripStatusLabel), prgUpload)
                Distribution.bCancelConversion = False
                btnGo.Text = "Go"

                ' Only a complete run shows the message and stops FTP; any other result leaves the
                ' FTP state as it is.
                If CompletionFlag = ConversionCompletionFlags.ConversionComplete Then
                    MessageBox.Show(Me, "Distribution of archive files is complete!", "ArcDist 2", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    Try
                        KillFTP(False)
                    Catch ex As Exception
                        Logger.Logit("Kill FTP Error in end: " & ex.Message, False)
                    End Try
                End If
            Else
                'Nothing selected...no files to distribute!
                MsgBox("Please select one or more files to distribute to the iNEWS System.", MsgBoxStyle.Information, "Nothing Selected")
            End If
            ' Controls are re-enabled on both paths, including the empty-selection message.
            EnableFormControls = True
        Else
            'Cancel functionality.......
            bCancelConversion = True

            ' Cancel only raises the shared flag that DoDistribution is given to read; the Go
            ' branch clears it after that call returns.
            btnGo.Text = "Go"
        End If

    End Sub

    ''' <summary>
    ''' btnGo is left out on purpose so it stays usable as Cancel during a run.
    ''' </summary>
    Private WriteOnly Property EnableFormControls As Boolean
        Set(value As Boolean)
            grpiNEWSStructure.Enabled = value
            btnFTPSettings.Enabled = value
            muArcDist2.Enabled = value
            fldArcDist2.Enabled = value
            flvArcDist2.Enabled = value
        End Set
    End Property

    ''' <summary>
    ''' Recovery is the shared RecoveryInfo. Yes with the file present selects that file and sets
    ''' PendingRecovery for the next Go. No asks a second confirmation before Clear; declining it,
    ''' or a missing file, keeps the recovery point for the next start.
    ''' </summary>
    Private Sub CheckIfRecoveryRequired()
        Recovery = New RecoveryInfo()
        If Recovery.RecoveryIndicated Then
            If MsgBox(String.Concat("Previous distribution does not appear to have completed!", Environment.NewLine, "Begin distribution from last known record?"), MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                lblFileCount.Text = Recovery.RecordNumber
                lblFileCount.ForeColor = Color.DarkRed
                If Not IsNothing(Recovery.Path) AndAlso My.Computer.FileSystem.FileExists(Recovery.Filename.FullName) Then
                    fldArcDist2.SelectNode(Recovery.Path.FullName, True, True)
                    ' Looks the file up by name in the folder just selected, so SelectNode must
                    ' have loaded that folder into the file view.
                    flvArcDist2.GetItemFromName(Recovery.Filename.Name).Selected = True
                    Recovery.PendingRecovery = True
                    Logger.Logit("Recovery started at record: " & Recovery.RecordNumber.ToString, False)
                    Return
                Else
                    MsgBox("File from which recovery should be made is missing!", MsgBoxStyle.Critical)
                    Return 'File that we need is NOT there...
                End If
            Else
                If MsgBox(String.Concat("Proceeding will delete the recovery point.", Environment.NewLine, "Recovery point will no longer be retrievable!", Environment.NewLine, "Are you sure?"), MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    Recovery.Clear()
                    Logger.Logit("Previously failed upload information deleted!", False)
                End If
            End If
        Else
            Return 'No recovery required...
        End If


    End Sub

    Private Sub ShowFTPSettings()
        lblIPAddressData.Text = Distribution.FTPSettings.IPAddress
        lblUsernameData.Text = Distribution.FTPSettings.UserName
        lblFolderData.Text = Distribution.FTPSettings.ArchiveRootDir
    End Sub

    Private Sub ExitToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

#Region "Build Example Tree & Helper Functions"
    ''' <summary>
    ''' Builds a dotted path and turns each segment into a tree level. MonthName abbreviates when
    ''' UseLongMonthNames is False: in March, YearMonth appends the current year and "MAR", or
    ''' "MARCH" with long names.
    ''' </summary>
    Private Sub MakeTreeExample(UploadMode As UploadModeEnum)
        Dim INEWSPath As String = "INEWS." & FTPSettings.ArchiveRootDir
        Select Case UploadMode
            Case UploadModeEnum.Rolodex
                ' The Rolodex sample letters are handled in BuildDirectoryTree: A to D become
                ' siblings under the root directory, and E, being last, joins them.
                INEWSPath &= ".A.B.C.D.E"
            Case UploadModeEnum.YearMonth
                INEWSPath &= "." & Year(Now).ToString & "." & MonthName(Month(Now), Not rxl.UseLongMonthNames).ToUpper
            Case UploadModeEnum.YearMonthDay
                INEWSPath &= "." & Year(Now).ToString & "." & MonthName(Month(Now), Not rxl.UseLongMonthNames).ToUpper & "." & DateAndTime.Day(Now).ToString
            Case UploadModeEnum.YearMonthDayQueue
                INEWSPath &= "." & Year(Now).ToString & "." & MonthName(Month(Now), Not rxl.UseLongMonthNames).ToUpper & "." & DateAndTime.Day(Now).ToString & "." & "QUEUE"
            ' SingleQueue adds nothing, so the preview shows only the prefix and the root
            ' directory.
            Case UploadModeEnum.SingleQueue

        End Select
        ' An ArchiveRootDir that contains dots becomes several tree levels.
        Dim DirectoryArray() As String = INEWSPath.Split(CChar("."))
        ' BuildDirectoryTree needs SelectedNode cleared with the nodes to start at the top level;
        ' Mono's Clear leaves it set.
        tvwExample.Nodes.Clear()
        tvwExample.SelectedNode = Nothing
        BuildDirectoryTree(DirectoryArray)
        tvwExample.ExpandAll()

    End Sub

    ''' <summary>
    ''' Each name is added under SelectedNode, which then moves to the new node, so every segment
    ''' nests under the previous one. Image 1 marks folders; the last segment and the letters A to D
    ''' get image 0. A to D leave SelectedNode where it is, so they stay siblings: for the Rolodex
    ''' preview, A, B, C, D and E all end up directly under the root directory.
    ''' </summary>
    Private Sub BuildDirectoryTree(Folders() As String)
        Dim LastIndex As Integer = Folders.Length - 1
        Dim Counter As Integer = 0
        With tvwExample
            For Each Folder As String In Folders
                If .SelectedNode Is Nothing Then
                    .Nodes.Add(Folder, Folder, 1)
                    .SelectedNode = .Nodes(Folder)
                Else
                    If Counter = LastIndex Then
                        .SelectedNode.Nodes.Add(Folder, Folder, 0)
                    ElseIf Folder = "A" Or Folder = "B" Or Folder = "C" Or Folder = "D" Then
                        .SelectedNode.Nodes.Add(Folder, Folder, 0)
                    Else
                        .SelectedNode.Nodes.Add(Folder, Folder, 1)
                    End If
                    If Folder <> "A" And Folder <> "B" And Folder <> "C" And Folder <> "D" Then
                        .SelectedNode = .SelectedNode.Nodes(Folder)
                    End If
                End If
                Counter += 1
            Next
        End With
    End Sub

    Private Sub DocumentationToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DocumentationToolStripMenuItem.Click
        ' The document path is relative to the program folder; Process.Start on it opens the file
        ' with its associated viewer.
        Dim path As String = System.IO.Path.Combine(My.Application.Info.DirectoryPath, "Documentation\Archive Distribution Utility 2.pdf")
        If My.Computer.FileSystem.FileExists(path) Then
            Process.Start(path)
        Else
            MsgBox("Documentation: Archive Distribution Utility 2.pdf is Missing!", vbInformation)
        End If
    End Sub

    Private Sub AboutToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AboutToolStripMenuItem.Click
        ' Version, minor revision and process bitness are read at run time from the assembly and
        ' the environment.
        MsgBox(Me.ProductName & vbNewLine &
                My.Application.Info.Copyright & vbNewLine &
                "Version: " & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Build & " Buld: " & My.Application.Info.Version.MinorRevision & vbNewLine &
                "ArcDist 2 is running as a " & IIf(Environment.Is64BitProcess, "64 Bit ", "32 Bit ") & "Process", MsgBoxStyle.OkOnly)
    End Sub

    ''' <summary>
    ''' Disabling the radio does not clear it, so a stored YearMonthDayQueue mode stays in effect.
    ''' </summary>
    Private Sub EnableYearMonthDayQueueToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EnableYearMonthDayQueueToolStripMenuItem.Click
        radYearMonthDayQueue.Enabled = EnableYearMonthDayQueueToolStripMenuItem.Checked
    End Sub

    ''' <summary>
    ''' Saved as "True"/"False" text, which the CBool in Load reads back.
    ''' </summary>
    Private Sub chkFullMonthNames_CheckedChanged(sender As Object, e As EventArgs) Handles chkFullMonthNames.CheckedChanged
        'Save Setting
        SetReg(My.Application.Info.ProductName, "Startup", "UseFullMonthnames", chkFullMonthNames.Checked.ToString())

        'set rxl setting
        rxl.UseLongMonthNames = chkFullMonthNames.Checked

        'Rebuild Example tree
        MakeTreeExample(UploadMode)
    End Sub

    ''' <summary>
    ''' Checks write access by creating and deleting a randomly named file in the program folder.
    ''' Any exception, not only a denied write, shows the message and ends the process at once.
    ''' </summary>
    Private Sub CheckForAdminAccess()
        Dim Fname As String = System.IO.Path.GetRandomFileName
        Dim NewPath As String = System.IO.Path.Combine(My.Application.Info.DirectoryPath, Fname)
        Try
            IO.File.WriteAllText(NewPath, "Hello, my name is joe and I work in a button factory...")
            IO.File.Delete(NewPath)
        Catch ex As Exception
            MsgBox("This program must be run As Administrator (Set shortcut properties on Compatibility tab to run as administrator!)" & vbNewLine &
                   "Or right-click on the application and select ""Run as Administrator""" & vbNewLine &
                   "If that option does not appear then check with your IT administrator.", MsgBoxStyle.Critical)
            End
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Any text other than exactly "0", including an empty string, turns the count red.
    ''' </summary>
    Private Sub lblRejectCount_TextChanged(sender As Object, e As EventArgs) Handles lblRejectCount.TextChanged
        If lblRejectCount.Text <> "0" Then
            lblRejectCount.ForeColor = Color.Red
        Else
            lblRejectCount.ForeColor = Color.Black
        End If

    End Sub

    ''' <summary>
    ''' Items are selected one by one rather than with SelectItems.
    ''' </summary>
    Private Sub btnSelectAll_Click(sender As Object, e As EventArgs) Handles btnSelectAll.Click
        For Each itm As LogicNP.FileViewControl.ListItem In flvArcDist2.Items
            itm.Selected = True
        Next
    End Sub

    Private Sub btnSelectNone_Click(sender As Object, e As EventArgs) Handles btnSelectNone.Click
        For Each itm As LogicNP.FileViewControl.ListItem In flvArcDist2.Items
            itm.Selected = False
        Next
    End Sub

    Private Sub OpenFolderWithLogFilesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OpenFolderWithLogFilesToolStripMenuItem.Click
        MsgBox("The folder with the log files will be opened." & vbNewLine &
               "There are potentially TWO log files..." & vbNewLine & vbNewLine &
               "ArcDistError.log" & vbNewLine &
               "LostFiles.rxl (if iNEWS rejected any files)" & vbNewLine & vbNewLine &
               "Please send both to Galritra if requested to do so.", vbInformation, "Log Files")

        ' The folder opens in the shell's file browser only after the message box is dismissed.
        System.Diagnostics.Process.Start(My.Application.Info.DirectoryPath)
    End Sub
End Class

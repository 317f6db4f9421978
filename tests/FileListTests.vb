Imports System.IO
Imports Galritra

Public Class FileListTests
    ''' <summary>
    ''' The tests use the application's own product name, so the Startup Path they set is the one
    ''' the window reads and the one checked after a folder click.
    ''' </summary>
    Private Shared ReadOnly Product As String = Galritra.My.Application.Info.ProductName

    ''' <summary>
    ''' Gives the file names in list order; the stub file list sorts them ignoring case, so the
    ''' expected arrays are written in sorted order.
    ''' </summary>
    Private Shared Function Listed(Main As frmArcDist2) As String()
        Return Main.flvArcDist2.Items.Select(Function(i) Path.GetFileName(i.Path)).ToArray()
    End Function

    <Fact>
    Public Sub ClickingAFolderListsItsRxlFilesAndTheNextStartOpensThere()
        FreshStart()
        Dim parent As String = NewFolder()
        Dim folder As String = Path.Combine(parent, "exports")
        WriteRxl(folder, "a.rxl", Record("20240105", "Q", "A", Story("a0")), Record("20240105", "Q", "A", Story("a1")))
        WriteRxl(folder, "b.rxl", Record("20240105", "Q", "A", Story("b0")), Record("20240105", "Q", "A", Story("b1")))
        ' The text file must not be listed: only the two .rxl files are expected after the click.
        File.WriteAllText(Path.Combine(folder, "notes.txt"), "not an export")
        RegistryClass.SetReg(Product, "Startup", "Path", parent)
        Dim main As frmArcDist2 = OpenMainWindow()
        Try
            ' The start folder is the parent, which holds no files itself, so the list begins
            ' empty.
            Assert.Empty(main.flvArcDist2.Items)
            ' The folder control's first child is the TreeView that the stub adds in its
            ' constructor; the test goes through it because the control exposes no tree of its
            ' own.
            Dim tree As TreeView = CType(main.fldArcDist2.Controls(0), TreeView)
            ' The selected node is the start folder. Single fails unless exactly one child is
            ' named "exports".
            Dim node As TreeNode = tree.SelectedNode.Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = "exports")
            ' OnNodeMouseClick is protected, so reflection calls it to raise NodeMouseClick as a
            ' real click would. The point 2 pixels inside the node's bounds passes the stub's
            ' Bounds check, so the click counts as one on the label, not on the expander.
            GetType(TreeView).GetMethod("OnNodeMouseClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                Invoke(tree, {New TreeNodeMouseClickEventArgs(node, MouseButtons.Left, 1, node.Bounds.X + 2, node.Bounds.Y + 2)})

            Assert.Equal({"a.rxl", "b.rxl"}, Listed(main))
            ' The click stores the clicked folder as the start path, so the second window, opened
            ' at the next step, lists the same two files.
            Assert.Equal(folder, RegistryClass.GetReg(Product, "Startup", "Path", ""))
        Finally
            CloseMainWindow()
        End Try
        main = OpenMainWindow()
        Try
            Assert.Equal({"a.rxl", "b.rxl"}, Listed(main))
        Finally
            CloseMainWindow()
        End Try
    End Sub

    <Fact>
    Public Sub SelectAllAndSelectNoneMarkEveryListedFile()
        FreshStart()
        Dim folder As String = NewFolder()
        WriteRxl(folder, "a.rxl", Record("20240105", "Q", "A", Story("a0")), Record("20240105", "Q", "A", Story("a1")))
        WriteRxl(folder, "b.rxl", Record("20240105", "Q", "A", Story("b0")), Record("20240105", "Q", "A", Story("b1")))
        RegistryClass.SetReg(Product, "Startup", "Path", folder)
        Dim main As frmArcDist2 = OpenMainWindow()
        Try
            main.btnSelectAll.PerformClick()
            ' SelectedCount counts the items whose list entry is selected, so both files count
            ' after Select All.
            Assert.Equal(2, main.flvArcDist2.SelectedCount)
            main.btnSelectNone.PerformClick()
            Assert.Equal(0, main.flvArcDist2.SelectedCount)
        Finally
            CloseMainWindow()
        End Try
    End Sub

    <Fact>
    Public Sub GoSendsTheOnlyListedFileWithoutASelection()
        FreshStart(Passive:=True)
        Dim folder As String = NewFolder()
        WriteRxl(folder, "only.rxl", Record("20240105", "Q", "A", Story("0")), Record("20240105", "Q", "A", Story("1")))
        RegistryClass.SetReg(Product, "Startup", "Path", folder)
        Dim main As frmArcDist2 = OpenMainWindow()
        Try
            ' With exactly one listed file and nothing selected, Go sends that file. Both records
            ' are dated 20240105, so the test expects their stories in queue ROOT.2024.JAN, year
            ' 2024, month January.
            Assert.Equal({"Distribution of archive files is complete!"}, Answering({DialogResult.OK}, Sub() main.btnGo.PerformClick()))
            Assert.Equal({Story("0"), Story("1")}, Stories("ROOT.2024.JAN"))
        Finally
            CloseMainWindow()
        End Try
    End Sub

    <Fact>
    Public Sub GoWithSeveralFilesWantsASelectionAndSendsEachSelectedFile()
        FreshStart()
        Dim folder As String = NewFolder()
        For Each name As String In {"a", "b", "c"}
            WriteRxl(folder, name & ".rxl", Record("20240105", "Q", "A", Story(name & "0")), Record("20240105", "Q", "A", Story(name & "1")))
        Next
        RegistryClass.SetReg(Product, "Startup", "Path", folder)
        Dim main As frmArcDist2 = OpenMainWindow()
        Try
            ' With three files and no selection, Go only shows the prompt, and the queue stays
            ' empty.
            Assert.Equal({"Please select one or more files to distribute to the iNEWS System."}, Answering({DialogResult.OK}, Sub() main.btnGo.PerformClick()))
            Assert.Empty(Stories("ROOT.2024.JAN"))

            ' GetItemFromName matches names ignoring case and gives Nothing for an unlisted name,
            ' which would fail here.
            main.flvArcDist2.GetItemFromName("a.rxl").Selected = True
            main.flvArcDist2.GetItemFromName("c.rxl").Selected = True
            Answering({DialogResult.OK}, Sub() main.btnGo.PerformClick())
            ' The stories of a and then c arrive in order, and file b, which was not selected,
            ' sends nothing.
            Assert.Equal({Story("a0"), Story("a1"), Story("c0"), Story("c1")}, Stories("ROOT.2024.JAN"))
        Finally
            CloseMainWindow()
        End Try
    End Sub

    <Fact>
    Public Sub CancelStopsTheRunAndYesAtTheNextStartResumesAfterTheLastRecordRead()
        FreshStart()
        Dim folder As String = NewFolder()
        ' Forty records make the run long enough to be stopped partway.
        Dim records = Enumerable.Range(0, 40).Select(Function(i) Record("20240105", "Q", "A", Story(i.ToString("00")))).ToArray()
        WriteRxl(folder, "long.rxl", records)
        RegistryClass.SetReg(Product, "Startup", "Path", folder)
        Dim main As frmArcDist2 = OpenMainWindow()
        Dim said As List(Of String)
        Try
            Dim cancelled As Boolean = False
            ' The callback clicks Go a second time, once, after at least three stories have
            ' arrived, to cancel. BeginInvoke runs that click on the window's thread, and
            ' cancelled stops the callback from clicking again.
            said = Answering({DialogResult.OK}, Sub() main.btnGo.PerformClick(),
                             Sub()
                                 If Not cancelled AndAlso Stories("ROOT.2024.JAN").Length >= 3 Then
                                     cancelled = True
                                     main.BeginInvoke(Sub() main.btnGo.PerformClick())
                                 End If
                             End Sub)
        Finally
            CloseMainWindow()
        End Try
        Dim sent As Integer = Stories("ROOT.2024.JAN").Length
        ' The count is read after the window closes. The message must name that same number; for
        ' example, 5 stories stored gives "record #5".
        Assert.True(sent < 40, "the run went to the end")
        Assert.Equal({"Conversion Cancelled on record #" & sent}, said)

        ' Opening a new window after the cancelled run must ask whether to resume; Yes must select
        ' long.rxl again.
        said = Answering({DialogResult.Yes}, Sub() main = OpenMainWindow())
        Try
            Assert.Equal({"Previous distribution does not appear to have completed!" & Environment.NewLine & "Begin distribution from last known record?"}, said)
            Assert.True(main.flvArcDist2.GetItemFromName("long.rxl").Selected)
            Answering({DialogResult.OK}, Sub() main.btnGo.PerformClick())
        Finally
            CloseMainWindow()
        End Try
        ' The fourth field of each record is its story, so the queue must hold all 40 stories once
        ' each, in order. The resumed run therefore neither repeats nor skips a record.
        Assert.Equal(records.Select(Function(r) r(3)).ToArray(), Stories("ROOT.2024.JAN"))
    End Sub

    <Fact>
    Public Sub NoThenYesAtStartDeletesTheRecoveryPoint()
        FreshStart()
        Dim file As String = WriteRxl(NewFolder(), "r.rxl", Record("20240105", "Q", "A", Story("0")), Record("20240105", "Q", "A", Story("1")))
        ' The recovery point is set directly here instead of by cancelling a run.
        Distribution.Recovery.Filename = New FileInfo(file)
        Distribution.Recovery.RecoveryIndicated = True

        ' Two prompts are answered in order, first No and then Yes.
        Dim said As List(Of String) = Answering({DialogResult.No, DialogResult.Yes}, Sub() OpenMainWindow())
        CloseMainWindow()

        Assert.Equal(2, said.Count)
        ' New RecoveryInfo instances are checked rather than Distribution.Recovery, whose values
        ' the test set itself.
        Assert.False(New Distribution.RecoveryInfo().RecoveryIndicated)
        Assert.Null(New Distribution.RecoveryInfo().Filename)
    End Sub
End Class

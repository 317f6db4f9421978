Imports System.IO
Imports Galritra

''' <summary>
''' Checks that the main window restores settings saved in the registry when it opens.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub MainWindowRestoresSavedSettingsAndBuildsTheExampleTree()
        FreshStart()
        Dim folder As String = NewFolder()
        WriteRxl(folder, "day.rxl", Record("20240105", "SHOW", "A", Story("one")), Record("20240105", "SHOW", "A", Story("two")))
        RegistryClass.SetReg(Galritra.My.Application.Info.ProductName, "Startup", "Path", folder)
        ' The saved UploadMode 2 is expected to select YearMonthDay.
        RegistryClass.SetReg(Galritra.My.Application.Info.ProductName, "Startup", "UploadMode", "2")
        RegistryClass.SetReg(Galritra.My.Application.Info.ProductName, "Startup", "UseFullMonthnames", "True")
        RegistryClass.SetReg(Galritra.My.Application.Info.ProductName, "Startup", "SampleMode", "True")

        Dim main As frmArcDist2 = OpenMainWindow()
        Try
            Assert.True(main.radYearMonthDay.Checked)
            Assert.True(main.chkFullMonthNames.Checked)
            Assert.Equal("ROOT", main.lblFolderData.Text)
            Assert.Equal("127.0.0.1", main.lblIPAddressData.Text)
            ' The one .rxl file in the saved path is listed.
            Assert.Equal(1, main.flvArcDist2.ItemCount)
            Assert.Equal("Sample Mode ON!", main.tsSampler.Text)
            Assert.True(Distribution.YMSampleMode)
            Dim node As TreeNode = main.tvwExample.Nodes(0)
            Dim path As New List(Of String)
            Do
                path.Add(node.Text)
                If node.Nodes.Count = 0 Then Exit Do
                node = node.Nodes(0)
            Loop
            ' The example tree follows the first child down from the top node and uses today's
            ' date in the chosen layout: full month name in capitals, and the day without a
            ' leading zero.
            Assert.Equal({"INEWS", "ROOT", Now.Year.ToString(), MonthName(Now.Month).ToUpper(), Now.Day.ToString()}, path)
        Finally
            CloseMainWindow()
        End Try
    End Sub
End Class

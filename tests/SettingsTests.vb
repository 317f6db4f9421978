Imports Galritra
Imports Xceed.Ftp

''' <summary>
''' Covers saving and loading FTP settings, logging in with them, and the settings dialog's buttons
''' and input checks.
''' </summary>
Public Class SettingsTests
    <Fact>
    Public Sub SavedSettingsComeBackWhileATestSettingsObjectLeavesThemAlone()
        FreshStart()
        RegistryClass.DelReg(Galritra.My.Application.Info.ProductName)
        ' The second delete runs on a key that is already gone and must not throw.
        RegistryClass.DelReg(Galritra.My.Application.Info.ProductName)
        Dim none As New FTPSettingsClass()
        ' With nothing saved, the defaults are empty strings, port 21, three recovery logins and
        ' active mode.
        Assert.Equal({"", "", "", "", "21", "3", "False"}, {none.IPAddress, none.UserName, none.Password, none.ArchiveRootDir, none.FTPPort.ToString(), none.MaxRecoveryLogins.ToString(), none.UsePassive.ToString()})

        ' Setting properties on a fresh object is expected to save them, even though the object is
        ' then dropped.
        With New FTPSettingsClass()
            .IPAddress = "127.0.0.1"
            .UserName = User
            .Password = Password
            .ArchiveRootDir = "ROOT"
            .FTPPort = 2121
            .MaxRecoveryLogins = 5
            .UsePassive = True
        End With
        ' Built through the constructor, which is expected to leave the saved values alone.
        Dim unsaved As New FTPSettingsClass("10.1.2.3", "other", "pw", "ELSEWHERE", 21, False)

        ' Deleting this unrelated recovery value must not touch the saved FTP settings.
        RegistryClass.DelReg(Galritra.My.Application.Info.ProductName, "Recovery", "File")

        Dim saved As New FTPSettingsClass()
        Assert.Equal({"127.0.0.1", User, Password, "ROOT", "2121", "5", "True"}, {saved.IPAddress, saved.UserName, saved.Password, saved.ArchiveRootDir, saved.FTPPort.ToString(), saved.MaxRecoveryLogins.ToString(), saved.UsePassive.ToString()})
        Assert.Equal("ELSEWHERE", unsaved.ArchiveRootDir)
    End Sub

    <Fact>
    Public Sub ConnectWithFTPClientLogsInOnlyWithTheRightPassword()
        FreshStart()
        Dim client As New FtpClient()
        Distribution.FTPSettings.ConnectWithFTPClient(client)
        Assert.True(client.Connected)
        client.Disconnect()

        Dim wrong As New FTPSettingsClass("127.0.0.1", User, "wrong", "ROOT", 21, False)
        ' 530 is the FTP reply for a refused login.
        Dim refused As Exception = Assert.ThrowsAny(Of Exception)(Sub() wrong.ConnectWithFTPClient(New FtpClient()))
        Assert.Contains("530", refused.Message)
    End Sub

    <Fact>
    Public Sub OkAfterAChangeSavesOnYesAndTheMainWindowShowsIt()
        FreshStart()
        Dim main As frmArcDist2 = OpenMainWindow()
        Try
            Dim edited As Boolean = False
            ' OnPump finds the open dialog and checks it shows the saved user. It then posts the
            ' edit and the OK click with BeginInvoke, so they run in the dialog's own loop. The
            ' edited flag stops a repeat on later ticks.
            Dim said As List(Of String) = Answering({DialogResult.Yes}, Sub() main.btnFTPSettings.PerformClick(),
                Sub()
                    Dim dialog As frmFTPSettings = Application.OpenForms.OfType(Of frmFTPSettings).FirstOrDefault()
                    If dialog Is Nothing OrElse edited Then Return
                    edited = True
                    Assert.Equal(User, dialog.txtUserName.Text)
                    dialog.BeginInvoke(Sub()
                                           dialog.txtUserName.Text = "producer"
                                           dialog.btnOK.PerformClick()
                                       End Sub)
                End Sub)

            ' Exactly one box comes up, the save confirmation, and it is answered Yes.
            Assert.Equal({"Save settings?" & Environment.NewLine & "Are You Sure?"}, said)
            Assert.Equal("producer", main.lblUsernameData.Text)
            Assert.Equal("producer", New FTPSettingsClass().UserName)

            Dim again As New frmFTPSettings()
            again.Show()
            ' The text 4.0 for maximum recovery logins is expected to be saved as 4.
            again.txtMaxRecoveryLogins.Text = "4.0"
            Answering({DialogResult.Yes}, Sub() again.btnOK.PerformClick())
            Assert.Equal(4, New FTPSettingsClass().MaxRecoveryLogins)
        Finally
            CloseMainWindow()
        End Try
    End Sub

    <Fact>
    Public Sub TestShowsTheResultAsAPictureAndTheRepliesInTheLog()
        FreshStart()
        Dim dialog As New frmFTPSettings()
        dialog.Show()
        Try
            dialog.btnTest.PerformClick()
            ' The status pictures are compared by the first pixel of the smile and sad resources.
            Assert.Equal(Galritra.My.Resources.smile.GetPixel(0, 0), CType(dialog.picFTPStatus.Image, Drawing.Bitmap).GetPixel(0, 0))
            Assert.Contains("230 User logged in", dialog.txtFTPReplies.Lines)

            dialog.txtDirectory.Text = "NOWHERE"
            ' This click is not wrapped in Answering, so a missing directory must change the
            ' picture without raising a message box.
            dialog.btnTest.PerformClick()
            Assert.Equal(Galritra.My.Resources.sad.GetPixel(0, 0), CType(dialog.picFTPStatus.Image, Drawing.Bitmap).GetPixel(0, 0))

            dialog.txtPassword.Text = "wrong"
            Dim said As List(Of String) = Answering({DialogResult.OK}, Sub() dialog.btnTest.PerformClick())
            ' A wrong password gives exactly one box, holding the 530 reply.
            Assert.Contains("530", Assert.Single(said))
            Assert.Equal(Galritra.My.Resources.sad.GetPixel(0, 0), CType(dialog.picFTPStatus.Image, Drawing.Bitmap).GetPixel(0, 0))
        Finally
            dialog.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub AnAddressBoxTakesDigitsOnlyAndMayBeEmptied()
        FreshStart()
        Dim dialog As New frmFTPSettings()
        dialog.Show()
        Try
            ' A window manager raises Activated when the dialog comes up; the checks start there.
            GetType(Form).GetMethod("OnActivated", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(dialog, {EventArgs.Empty})
            ' The fourth address box is found by name among nested controls.
            Dim octet As TextBox = CType(dialog.Controls.Find("txtIPFour", True).Single(), TextBox)
            dialog.ActiveControl = octet
            ' A letter gets one warning box. Emptying the box afterwards must raise none.
            Assert.Equal({"Cannot insert non-numeric items!"}, Answering({DialogResult.OK}, Sub() octet.Text = "x"))
            octet.Text = "1"
            Assert.Empty(Answering({DialogResult.OK}, Sub() octet.Text = ""))
        Finally
            dialog.Dispose()
        End Try
    End Sub
End Class

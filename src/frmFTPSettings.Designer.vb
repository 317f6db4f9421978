<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFTPSettings
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.grpFTPSettings = New System.Windows.Forms.GroupBox()
        Me.txtMaxRecoveryLogins = New System.Windows.Forms.TextBox()
        Me.lblMaxRecovery = New System.Windows.Forms.Label()
        Me.chkPassive = New System.Windows.Forms.CheckBox()
        Me.txtIPTwo = New System.Windows.Forms.TextBox()
        Me.txtIPThree = New System.Windows.Forms.TextBox()
        Me.picFTPStatus = New System.Windows.Forms.PictureBox()
        Me.txtIPFour = New System.Windows.Forms.TextBox()
        Me.btnTest = New System.Windows.Forms.Button()
        Me.lblDotThree = New System.Windows.Forms.Label()
        Me.txtPort = New System.Windows.Forms.TextBox()
        Me.lblDotTwo = New System.Windows.Forms.Label()
        Me.txtDirectory = New System.Windows.Forms.TextBox()
        Me.txtIPOne = New System.Windows.Forms.TextBox()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.lblDotOne = New System.Windows.Forms.Label()
        Me.txtUserName = New System.Windows.Forms.TextBox()
        Me.lblFTPPort = New System.Windows.Forms.Label()
        Me.lblFolder = New System.Windows.Forms.Label()
        Me.lblPassword = New System.Windows.Forms.Label()
        Me.lblUserName = New System.Windows.Forms.Label()
        Me.lblFTPAddress = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.txtFTPReplies = New System.Windows.Forms.TextBox()
        Me.lblMoreLess = New System.Windows.Forms.Label()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.sfdFTPLog = New System.Windows.Forms.SaveFileDialog()
        Me.grpFTPSettings.SuspendLayout()
        CType(Me.picFTPStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpFTPSettings
        '
        Me.grpFTPSettings.Controls.Add(Me.txtMaxRecoveryLogins)
        Me.grpFTPSettings.Controls.Add(Me.lblMaxRecovery)
        Me.grpFTPSettings.Controls.Add(Me.chkPassive)
        Me.grpFTPSettings.Controls.Add(Me.txtIPTwo)
        Me.grpFTPSettings.Controls.Add(Me.txtIPThree)
        Me.grpFTPSettings.Controls.Add(Me.picFTPStatus)
        Me.grpFTPSettings.Controls.Add(Me.txtIPFour)
        Me.grpFTPSettings.Controls.Add(Me.btnTest)
        Me.grpFTPSettings.Controls.Add(Me.lblDotThree)
        Me.grpFTPSettings.Controls.Add(Me.txtPort)
        Me.grpFTPSettings.Controls.Add(Me.lblDotTwo)
        Me.grpFTPSettings.Controls.Add(Me.txtDirectory)
        Me.grpFTPSettings.Controls.Add(Me.txtIPOne)
        Me.grpFTPSettings.Controls.Add(Me.txtPassword)
        Me.grpFTPSettings.Controls.Add(Me.lblDotOne)
        Me.grpFTPSettings.Controls.Add(Me.txtUserName)
        Me.grpFTPSettings.Controls.Add(Me.lblFTPPort)
        Me.grpFTPSettings.Controls.Add(Me.lblFolder)
        Me.grpFTPSettings.Controls.Add(Me.lblPassword)
        Me.grpFTPSettings.Controls.Add(Me.lblUserName)
        Me.grpFTPSettings.Controls.Add(Me.lblFTPAddress)
        Me.grpFTPSettings.ForeColor = System.Drawing.Color.Black
        Me.grpFTPSettings.Location = New System.Drawing.Point(13, 20)
        Me.grpFTPSettings.Name = "grpFTPSettings"
        Me.grpFTPSettings.Size = New System.Drawing.Size(313, 244)
        Me.grpFTPSettings.TabIndex = 13
        Me.grpFTPSettings.TabStop = False
        Me.grpFTPSettings.Text = "iNEWS FTP Settings"
        '
        'txtMaxRecoveryLogins
        '
        Me.txtMaxRecoveryLogins.Location = New System.Drawing.Point(127, 179)
        Me.txtMaxRecoveryLogins.Name = "txtMaxRecoveryLogins"
        Me.txtMaxRecoveryLogins.Size = New System.Drawing.Size(32, 20)
        Me.txtMaxRecoveryLogins.TabIndex = 23
        Me.txtMaxRecoveryLogins.Text = "3"
        Me.txtMaxRecoveryLogins.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblMaxRecovery
        '
        Me.lblMaxRecovery.AutoSize = True
        Me.lblMaxRecovery.Location = New System.Drawing.Point(14, 182)
        Me.lblMaxRecovery.Name = "lblMaxRecovery"
        Me.lblMaxRecovery.Size = New System.Drawing.Size(110, 13)
        Me.lblMaxRecovery.TabIndex = 24
        Me.lblMaxRecovery.Text = "Max Recovery Logins"
        '
        'chkPassive
        '
        Me.chkPassive.AutoSize = True
        Me.chkPassive.Location = New System.Drawing.Point(15, 209)
        Me.chkPassive.Name = "chkPassive"
        Me.chkPassive.Size = New System.Drawing.Size(120, 17)
        Me.chkPassive.TabIndex = 22
        Me.chkPassive.Text = "Passive Connection"
        Me.chkPassive.UseVisualStyleBackColor = True
        '
        'txtIPTwo
        '
        Me.txtIPTwo.Location = New System.Drawing.Point(140, 27)
        Me.txtIPTwo.Name = "txtIPTwo"
        Me.txtIPTwo.Size = New System.Drawing.Size(43, 20)
        Me.txtIPTwo.TabIndex = 1
        '
        'txtIPThree
        '
        Me.txtIPThree.Location = New System.Drawing.Point(191, 27)
        Me.txtIPThree.Name = "txtIPThree"
        Me.txtIPThree.Size = New System.Drawing.Size(43, 20)
        Me.txtIPThree.TabIndex = 2
        '
        'picFTPStatus
        '
        Me.picFTPStatus.Image = My.Resources.Resources.plain
        Me.picFTPStatus.Location = New System.Drawing.Point(245, 170)
        Me.picFTPStatus.Name = "picFTPStatus"
        Me.picFTPStatus.Size = New System.Drawing.Size(57, 56)
        Me.picFTPStatus.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picFTPStatus.TabIndex = 11
        Me.picFTPStatus.TabStop = False
        '
        'txtIPFour
        '
        Me.txtIPFour.Location = New System.Drawing.Point(242, 27)
        Me.txtIPFour.Name = "txtIPFour"
        Me.txtIPFour.Size = New System.Drawing.Size(43, 20)
        Me.txtIPFour.TabIndex = 3
        '
        'btnTest
        '
        Me.btnTest.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTest.Location = New System.Drawing.Point(169, 182)
        Me.btnTest.Name = "btnTest"
        Me.btnTest.Size = New System.Drawing.Size(65, 24)
        Me.btnTest.TabIndex = 8
        Me.btnTest.Text = "&Test"
        Me.btnTest.UseVisualStyleBackColor = True
        '
        'lblDotThree
        '
        Me.lblDotThree.AutoSize = True
        Me.lblDotThree.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDotThree.Location = New System.Drawing.Point(232, 27)
        Me.lblDotThree.Name = "lblDotThree"
        Me.lblDotThree.Size = New System.Drawing.Size(13, 20)
        Me.lblDotThree.TabIndex = 17
        Me.lblDotThree.Text = "."
        '
        'txtPort
        '
        Me.txtPort.Location = New System.Drawing.Point(89, 143)
        Me.txtPort.Name = "txtPort"
        Me.txtPort.Size = New System.Drawing.Size(32, 20)
        Me.txtPort.TabIndex = 7
        Me.txtPort.Text = "21"
        Me.txtPort.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblDotTwo
        '
        Me.lblDotTwo.AutoSize = True
        Me.lblDotTwo.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDotTwo.Location = New System.Drawing.Point(182, 27)
        Me.lblDotTwo.Name = "lblDotTwo"
        Me.lblDotTwo.Size = New System.Drawing.Size(13, 20)
        Me.lblDotTwo.TabIndex = 16
        Me.lblDotTwo.Text = "."
        '
        'txtDirectory
        '
        Me.txtDirectory.Location = New System.Drawing.Point(89, 114)
        Me.txtDirectory.Name = "txtDirectory"
        Me.txtDirectory.Size = New System.Drawing.Size(199, 20)
        Me.txtDirectory.TabIndex = 6
        '
        'txtIPOne
        '
        Me.txtIPOne.Location = New System.Drawing.Point(89, 27)
        Me.txtIPOne.Name = "txtIPOne"
        Me.txtIPOne.Size = New System.Drawing.Size(43, 20)
        Me.txtIPOne.TabIndex = 0
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(89, 85)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.Size = New System.Drawing.Size(199, 20)
        Me.txtPassword.TabIndex = 5
        '
        'lblDotOne
        '
        Me.lblDotOne.AutoSize = True
        Me.lblDotOne.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDotOne.Location = New System.Drawing.Point(131, 27)
        Me.lblDotOne.Name = "lblDotOne"
        Me.lblDotOne.Size = New System.Drawing.Size(13, 20)
        Me.lblDotOne.TabIndex = 15
        Me.lblDotOne.Text = "."
        '
        'txtUserName
        '
        Me.txtUserName.Location = New System.Drawing.Point(89, 56)
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.Size = New System.Drawing.Size(199, 20)
        Me.txtUserName.TabIndex = 4
        '
        'lblFTPPort
        '
        Me.lblFTPPort.AutoSize = True
        Me.lblFTPPort.Location = New System.Drawing.Point(34, 146)
        Me.lblFTPPort.Name = "lblFTPPort"
        Me.lblFTPPort.Size = New System.Drawing.Size(49, 13)
        Me.lblFTPPort.TabIndex = 21
        Me.lblFTPPort.Text = "FTP Port"
        Me.lblFTPPort.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblFolder
        '
        Me.lblFolder.AutoSize = True
        Me.lblFolder.Location = New System.Drawing.Point(8, 117)
        Me.lblFolder.Name = "lblFolder"
        Me.lblFolder.Size = New System.Drawing.Size(75, 13)
        Me.lblFolder.TabIndex = 20
        Me.lblFolder.Text = "Starting Folder"
        Me.lblFolder.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblPassword
        '
        Me.lblPassword.AutoSize = True
        Me.lblPassword.Location = New System.Drawing.Point(30, 88)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(53, 13)
        Me.lblPassword.TabIndex = 19
        Me.lblPassword.Text = "Password"
        Me.lblPassword.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblUserName
        '
        Me.lblUserName.AutoSize = True
        Me.lblUserName.Location = New System.Drawing.Point(23, 59)
        Me.lblUserName.Name = "lblUserName"
        Me.lblUserName.Size = New System.Drawing.Size(60, 13)
        Me.lblUserName.TabIndex = 18
        Me.lblUserName.Text = "User Name"
        Me.lblUserName.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblFTPAddress
        '
        Me.lblFTPAddress.AutoSize = True
        Me.lblFTPAddress.Location = New System.Drawing.Point(15, 30)
        Me.lblFTPAddress.Name = "lblFTPAddress"
        Me.lblFTPAddress.Size = New System.Drawing.Size(68, 13)
        Me.lblFTPAddress.TabIndex = 14
        Me.lblFTPAddress.Text = "FTP Address"
        Me.lblFTPAddress.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(46, 288)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(82, 28)
        Me.btnOK.TabIndex = 9
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(178, 288)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(82, 28)
        Me.btnCancel.TabIndex = 10
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'txtFTPReplies
        '
        Me.txtFTPReplies.Location = New System.Drawing.Point(20, 354)
        Me.txtFTPReplies.Multiline = True
        Me.txtFTPReplies.Name = "txtFTPReplies"
        Me.txtFTPReplies.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtFTPReplies.Size = New System.Drawing.Size(297, 252)
        Me.txtFTPReplies.TabIndex = 11
        '
        'lblMoreLess
        '
        Me.lblMoreLess.AutoSize = True
        Me.lblMoreLess.Location = New System.Drawing.Point(9, 327)
        Me.lblMoreLess.Name = "lblMoreLess"
        Me.lblMoreLess.Size = New System.Drawing.Size(39, 13)
        Me.lblMoreLess.TabIndex = 23
        Me.lblMoreLess.Text = "+ more"
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(124, 612)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(73, 25)
        Me.btnSave.TabIndex = 12
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'frmFTPSettings
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(339, 350)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.lblMoreLess)
        Me.Controls.Add(Me.txtFTPReplies)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.grpFTPSettings)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.MaximumSize = New System.Drawing.Size(355, 720)
        Me.MinimumSize = New System.Drawing.Size(355, 389)
        Me.Name = "frmFTPSettings"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "FTP Settings"
        Me.grpFTPSettings.ResumeLayout(False)
        Me.grpFTPSettings.PerformLayout()
        CType(Me.picFTPStatus, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grpFTPSettings As System.Windows.Forms.GroupBox
    Friend WithEvents picFTPStatus As System.Windows.Forms.PictureBox
    Friend WithEvents btnTest As System.Windows.Forms.Button
    Friend WithEvents txtPort As System.Windows.Forms.TextBox
    Friend WithEvents txtDirectory As System.Windows.Forms.TextBox
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtUserName As System.Windows.Forms.TextBox
    Friend WithEvents lblFTPPort As System.Windows.Forms.Label
    Friend WithEvents lblFolder As System.Windows.Forms.Label
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents lblUserName As System.Windows.Forms.Label
    Friend WithEvents lblFTPAddress As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Private WithEvents txtIPTwo As System.Windows.Forms.TextBox
    Private WithEvents txtIPThree As System.Windows.Forms.TextBox
    Private WithEvents txtIPFour As System.Windows.Forms.TextBox
    Private WithEvents lblDotThree As System.Windows.Forms.Label
    Private WithEvents lblDotTwo As System.Windows.Forms.Label
    Private WithEvents txtIPOne As System.Windows.Forms.TextBox
    Private WithEvents lblDotOne As System.Windows.Forms.Label
    Friend WithEvents txtFTPReplies As System.Windows.Forms.TextBox
    Friend WithEvents lblMoreLess As System.Windows.Forms.Label
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents sfdFTPLog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents chkPassive As System.Windows.Forms.CheckBox
    Friend WithEvents txtMaxRecoveryLogins As TextBox
    Friend WithEvents lblMaxRecovery As Label
End Class

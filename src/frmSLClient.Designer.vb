<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSLClient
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSLClient))
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.btnClearLog = New System.Windows.Forms.Button()
        Me.rtbLog = New System.Windows.Forms.RichTextBox()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.btnFolders = New System.Windows.Forms.Button()
        Me.btnDownloadSLC = New System.Windows.Forms.Button()
        Me.btnUnzipSLC = New System.Windows.Forms.Button()
        Me.btnInstallSLC = New System.Windows.Forms.Button()
        Me.btnSettings = New System.Windows.Forms.Button()
        Me.btnUpdate = New System.Windows.Forms.Button()
        Me.btnIcons = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.BtnFolderSecurity = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.BtnManualUpdate = New System.Windows.Forms.Button()
        Me.BtnSLLogon = New System.Windows.Forms.Button()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.btnClearLog)
        Me.GroupBox3.Controls.Add(Me.rtbLog)
        Me.GroupBox3.Location = New System.Drawing.Point(348, 12)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(624, 511)
        Me.GroupBox3.TabIndex = 4
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Log"
        '
        'btnClearLog
        '
        Me.btnClearLog.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClearLog.Location = New System.Drawing.Point(543, 19)
        Me.btnClearLog.Name = "btnClearLog"
        Me.btnClearLog.Size = New System.Drawing.Size(75, 23)
        Me.btnClearLog.TabIndex = 3
        Me.btnClearLog.Text = "Clear Log"
        Me.btnClearLog.UseVisualStyleBackColor = True
        '
        'rtbLog
        '
        Me.rtbLog.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rtbLog.Location = New System.Drawing.Point(6, 46)
        Me.rtbLog.Name = "rtbLog"
        Me.rtbLog.Size = New System.Drawing.Size(612, 459)
        Me.rtbLog.TabIndex = 2
        Me.rtbLog.Text = ""
        '
        'btnExit
        '
        Me.btnExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExit.Location = New System.Drawing.Point(891, 529)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(75, 23)
        Me.btnExit.TabIndex = 6
        Me.btnExit.Text = "E&xit"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'btnFolders
        '
        Me.btnFolders.Location = New System.Drawing.Point(6, 62)
        Me.btnFolders.Name = "btnFolders"
        Me.btnFolders.Size = New System.Drawing.Size(318, 23)
        Me.btnFolders.TabIndex = 4
        Me.btnFolders.Text = "Folder Structure"
        Me.btnFolders.UseVisualStyleBackColor = True
        '
        'btnDownloadSLC
        '
        Me.btnDownloadSLC.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDownloadSLC.Location = New System.Drawing.Point(6, 29)
        Me.btnDownloadSLC.Name = "btnDownloadSLC"
        Me.btnDownloadSLC.Size = New System.Drawing.Size(318, 23)
        Me.btnDownloadSLC.TabIndex = 7
        Me.btnDownloadSLC.Text = "Download Client Software"
        Me.btnDownloadSLC.UseVisualStyleBackColor = True
        '
        'btnUnzipSLC
        '
        Me.btnUnzipSLC.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUnzipSLC.Location = New System.Drawing.Point(6, 58)
        Me.btnUnzipSLC.Name = "btnUnzipSLC"
        Me.btnUnzipSLC.Size = New System.Drawing.Size(318, 23)
        Me.btnUnzipSLC.TabIndex = 8
        Me.btnUnzipSLC.Text = "Unzip Client Software"
        Me.btnUnzipSLC.UseVisualStyleBackColor = True
        '
        'btnInstallSLC
        '
        Me.btnInstallSLC.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnInstallSLC.Location = New System.Drawing.Point(6, 87)
        Me.btnInstallSLC.Name = "btnInstallSLC"
        Me.btnInstallSLC.Size = New System.Drawing.Size(318, 23)
        Me.btnInstallSLC.TabIndex = 9
        Me.btnInstallSLC.Text = "Install Client Software"
        Me.btnInstallSLC.UseVisualStyleBackColor = True
        '
        'btnSettings
        '
        Me.btnSettings.Location = New System.Drawing.Point(6, 91)
        Me.btnSettings.Name = "btnSettings"
        Me.btnSettings.Size = New System.Drawing.Size(318, 23)
        Me.btnSettings.TabIndex = 10
        Me.btnSettings.Text = "Connect to Server"
        Me.btnSettings.UseVisualStyleBackColor = True
        '
        'btnUpdate
        '
        Me.btnUpdate.Location = New System.Drawing.Point(6, 33)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(318, 23)
        Me.btnUpdate.TabIndex = 11
        Me.btnUpdate.Text = "Update Software"
        Me.btnUpdate.UseVisualStyleBackColor = True
        '
        'btnIcons
        '
        Me.btnIcons.Location = New System.Drawing.Point(6, 62)
        Me.btnIcons.Name = "btnIcons"
        Me.btnIcons.Size = New System.Drawing.Size(318, 23)
        Me.btnIcons.TabIndex = 12
        Me.btnIcons.Text = "Create Desktop Icons"
        Me.btnIcons.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnDownloadSLC)
        Me.GroupBox1.Controls.Add(Me.btnUnzipSLC)
        Me.GroupBox1.Controls.Add(Me.btnInstallSLC)
        Me.GroupBox1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(330, 125)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Step 1 : Download and Install"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.BtnFolderSecurity)
        Me.GroupBox2.Controls.Add(Me.btnFolders)
        Me.GroupBox2.Controls.Add(Me.btnSettings)
        Me.GroupBox2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.GroupBox2.Location = New System.Drawing.Point(12, 143)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(330, 130)
        Me.GroupBox2.TabIndex = 13
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Step 2 : Connect to Server"
        '
        'BtnFolderSecurity
        '
        Me.BtnFolderSecurity.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnFolderSecurity.Location = New System.Drawing.Point(6, 33)
        Me.BtnFolderSecurity.Name = "BtnFolderSecurity"
        Me.BtnFolderSecurity.Size = New System.Drawing.Size(318, 23)
        Me.BtnFolderSecurity.TabIndex = 6
        Me.BtnFolderSecurity.Text = "Folder Security"
        Me.BtnFolderSecurity.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.BtnSLLogon)
        Me.GroupBox4.Controls.Add(Me.BtnManualUpdate)
        Me.GroupBox4.Controls.Add(Me.btnUpdate)
        Me.GroupBox4.Controls.Add(Me.btnIcons)
        Me.GroupBox4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.GroupBox4.Location = New System.Drawing.Point(12, 279)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(330, 161)
        Me.GroupBox4.TabIndex = 14
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Step 3 : Update the Software"
        '
        'BtnManualUpdate
        '
        Me.BtnManualUpdate.Location = New System.Drawing.Point(6, 91)
        Me.BtnManualUpdate.Name = "BtnManualUpdate"
        Me.BtnManualUpdate.Size = New System.Drawing.Size(318, 23)
        Me.BtnManualUpdate.TabIndex = 13
        Me.BtnManualUpdate.Text = "Manually Update to Server Version"
        Me.BtnManualUpdate.UseVisualStyleBackColor = True
        '
        'BtnSLLogon
        '
        Me.BtnSLLogon.Location = New System.Drawing.Point(6, 120)
        Me.BtnSLLogon.Name = "BtnSLLogon"
        Me.BtnSLLogon.Size = New System.Drawing.Size(318, 23)
        Me.BtnSLLogon.TabIndex = 14
        Me.BtnSLLogon.Text = "Logon to WelvaZo"
        Me.BtnSLLogon.UseVisualStyleBackColor = True
        '
        'frmSLClient
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(984, 561)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.GroupBox3)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmSLClient"
        Me.Text = "WelvaZo - Client Installation"
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents btnClearLog As System.Windows.Forms.Button
    Friend WithEvents rtbLog As System.Windows.Forms.RichTextBox
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents btnFolders As System.Windows.Forms.Button
    Friend WithEvents btnDownloadSLC As System.Windows.Forms.Button
    Friend WithEvents btnUnzipSLC As System.Windows.Forms.Button
    Friend WithEvents btnInstallSLC As System.Windows.Forms.Button
    Friend WithEvents btnSettings As System.Windows.Forms.Button
    Friend WithEvents btnUpdate As System.Windows.Forms.Button
    Friend WithEvents btnIcons As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents BtnFolderSecurity As System.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents BtnSLLogon As System.Windows.Forms.Button
    Friend WithEvents BtnManualUpdate As System.Windows.Forms.Button
End Class

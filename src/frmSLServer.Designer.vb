<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSLServer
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSLServer))
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.btnClearLog = New System.Windows.Forms.Button()
        Me.rtbLog = New System.Windows.Forms.RichTextBox()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.btnSLDownload = New System.Windows.Forms.Button()
        Me.btnFolders = New System.Windows.Forms.Button()
        Me.btnSQLDownload = New System.Windows.Forms.Button()
        Me.btnSQLInstall = New System.Windows.Forms.Button()
        Me.btnSLInstall = New System.Windows.Forms.Button()
        Me.btnDBDownload = New System.Windows.Forms.Button()
        Me.btnSettings = New System.Windows.Forms.Button()
        Me.btnDBRestore = New System.Windows.Forms.Button()
        Me.btnIcons = New System.Windows.Forms.Button()
        Me.btnUpdate = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.btnClearLog)
        Me.GroupBox3.Controls.Add(Me.rtbLog)
        Me.GroupBox3.Location = New System.Drawing.Point(241, 12)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(731, 511)
        Me.GroupBox3.TabIndex = 3
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Log"
        '
        'btnClearLog
        '
        Me.btnClearLog.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClearLog.Location = New System.Drawing.Point(650, 19)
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
        Me.rtbLog.Size = New System.Drawing.Size(719, 459)
        Me.rtbLog.TabIndex = 2
        Me.rtbLog.Text = ""
        '
        'btnExit
        '
        Me.btnExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExit.Location = New System.Drawing.Point(891, 529)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(75, 23)
        Me.btnExit.TabIndex = 5
        Me.btnExit.Text = "E&xit"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'btnSLDownload
        '
        Me.btnSLDownload.Location = New System.Drawing.Point(6, 19)
        Me.btnSLDownload.Name = "btnSLDownload"
        Me.btnSLDownload.Size = New System.Drawing.Size(211, 23)
        Me.btnSLDownload.TabIndex = 9
        Me.btnSLDownload.Text = "SupplyLogic Server Download"
        Me.btnSLDownload.UseVisualStyleBackColor = True
        '
        'btnFolders
        '
        Me.btnFolders.Location = New System.Drawing.Point(6, 77)
        Me.btnFolders.Name = "btnFolders"
        Me.btnFolders.Size = New System.Drawing.Size(211, 23)
        Me.btnFolders.TabIndex = 8
        Me.btnFolders.Text = "Folder Structure"
        Me.btnFolders.UseVisualStyleBackColor = True
        '
        'btnSQLDownload
        '
        Me.btnSQLDownload.Location = New System.Drawing.Point(6, 19)
        Me.btnSQLDownload.Name = "btnSQLDownload"
        Me.btnSQLDownload.Size = New System.Drawing.Size(211, 23)
        Me.btnSQLDownload.TabIndex = 10
        Me.btnSQLDownload.Text = "Microsoft SQL 2019 Download"
        Me.btnSQLDownload.UseVisualStyleBackColor = True
        '
        'btnSQLInstall
        '
        Me.btnSQLInstall.Location = New System.Drawing.Point(6, 48)
        Me.btnSQLInstall.Name = "btnSQLInstall"
        Me.btnSQLInstall.Size = New System.Drawing.Size(211, 23)
        Me.btnSQLInstall.TabIndex = 11
        Me.btnSQLInstall.Text = "Microsoft SQL 2019 Install"
        Me.btnSQLInstall.UseVisualStyleBackColor = True
        '
        'btnSLInstall
        '
        Me.btnSLInstall.Location = New System.Drawing.Point(6, 48)
        Me.btnSLInstall.Name = "btnSLInstall"
        Me.btnSLInstall.Size = New System.Drawing.Size(211, 23)
        Me.btnSLInstall.TabIndex = 12
        Me.btnSLInstall.Text = "SupplyLogic Server Install"
        Me.btnSLInstall.UseVisualStyleBackColor = True
        '
        'btnDBDownload
        '
        Me.btnDBDownload.Location = New System.Drawing.Point(6, 19)
        Me.btnDBDownload.Name = "btnDBDownload"
        Me.btnDBDownload.Size = New System.Drawing.Size(211, 23)
        Me.btnDBDownload.TabIndex = 13
        Me.btnDBDownload.Text = "SupplyLogic Database Download"
        Me.btnDBDownload.UseVisualStyleBackColor = True
        '
        'btnSettings
        '
        Me.btnSettings.Location = New System.Drawing.Point(6, 77)
        Me.btnSettings.Name = "btnSettings"
        Me.btnSettings.Size = New System.Drawing.Size(211, 23)
        Me.btnSettings.TabIndex = 14
        Me.btnSettings.Text = "Connect to Database"
        Me.btnSettings.UseVisualStyleBackColor = True
        '
        'btnDBRestore
        '
        Me.btnDBRestore.Location = New System.Drawing.Point(6, 48)
        Me.btnDBRestore.Name = "btnDBRestore"
        Me.btnDBRestore.Size = New System.Drawing.Size(211, 23)
        Me.btnDBRestore.TabIndex = 15
        Me.btnDBRestore.Text = "SupplyLogic Database Restore"
        Me.btnDBRestore.UseVisualStyleBackColor = True
        '
        'btnIcons
        '
        Me.btnIcons.Location = New System.Drawing.Point(6, 106)
        Me.btnIcons.Name = "btnIcons"
        Me.btnIcons.Size = New System.Drawing.Size(211, 23)
        Me.btnIcons.TabIndex = 17
        Me.btnIcons.Text = "Create Desktop Icons"
        Me.btnIcons.UseVisualStyleBackColor = True
        '
        'btnUpdate
        '
        Me.btnUpdate.Location = New System.Drawing.Point(6, 24)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(211, 23)
        Me.btnUpdate.TabIndex = 16
        Me.btnUpdate.Text = "Update Software"
        Me.btnUpdate.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnSQLDownload)
        Me.GroupBox1.Controls.Add(Me.btnSQLInstall)
        Me.GroupBox1.ForeColor = System.Drawing.Color.Blue
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(223, 82)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "SQL Server Install"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.btnSLDownload)
        Me.GroupBox2.Controls.Add(Me.btnSLInstall)
        Me.GroupBox2.Controls.Add(Me.btnIcons)
        Me.GroupBox2.Controls.Add(Me.btnFolders)
        Me.GroupBox2.ForeColor = System.Drawing.Color.Blue
        Me.GroupBox2.Location = New System.Drawing.Point(12, 105)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(223, 142)
        Me.GroupBox2.TabIndex = 4
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "SupplyLogic Server Install"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.btnDBDownload)
        Me.GroupBox4.Controls.Add(Me.btnDBRestore)
        Me.GroupBox4.Controls.Add(Me.btnSettings)
        Me.GroupBox4.ForeColor = System.Drawing.Color.Blue
        Me.GroupBox4.Location = New System.Drawing.Point(12, 253)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(223, 114)
        Me.GroupBox4.TabIndex = 4
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Restore Database"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.btnUpdate)
        Me.GroupBox5.ForeColor = System.Drawing.Color.Blue
        Me.GroupBox5.Location = New System.Drawing.Point(12, 373)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(223, 61)
        Me.GroupBox5.TabIndex = 4
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Update to Latest Version"
        '
        'frmSLServer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(984, 561)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.GroupBox3)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmSLServer"
        Me.Text = "SupplyLogic - Server"
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents btnClearLog As System.Windows.Forms.Button
    Friend WithEvents rtbLog As System.Windows.Forms.RichTextBox
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents btnSLDownload As System.Windows.Forms.Button
    Friend WithEvents btnFolders As System.Windows.Forms.Button
    Friend WithEvents btnSQLDownload As Button
    Friend WithEvents btnSQLInstall As Button
    Friend WithEvents btnSLInstall As Button
    Friend WithEvents btnDBDownload As Button
    Friend WithEvents btnSettings As Button
    Friend WithEvents btnDBRestore As Button
    Friend WithEvents btnIcons As Button
    Friend WithEvents btnUpdate As Button
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents GroupBox5 As GroupBox

End Class

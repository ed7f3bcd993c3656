<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSLRegistry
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSLRegistry))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblInstallPath = New System.Windows.Forms.Label()
        Me.txtInstallPath = New System.Windows.Forms.TextBox()
        Me.lblDBServer = New System.Windows.Forms.Label()
        Me.txtDBServer = New System.Windows.Forms.TextBox()
        Me.lblLMServer = New System.Windows.Forms.Label()
        Me.txtLMServer = New System.Windows.Forms.TextBox()
        Me.lblDatabase = New System.Windows.Forms.Label()
        Me.txtDatabase = New System.Windows.Forms.TextBox()
        Me.lblDailyPostMinutes = New System.Windows.Forms.Label()
        Me.txtDailyPostMinutes = New System.Windows.Forms.TextBox()
        Me.lblDailyPostStart = New System.Windows.Forms.Label()
        Me.txtDailyPostStart = New System.Windows.Forms.TextBox()
        Me.lblDailyPostStop = New System.Windows.Forms.Label()
        Me.txtDailyPostStop = New System.Windows.Forms.TextBox()
        Me.lblLastUpdate = New System.Windows.Forms.Label()
        Me.txtLastUpdate = New System.Windows.Forms.TextBox()
        Me.lbl64BitOS = New System.Windows.Forms.Label()
        Me.txt64BitOS = New System.Windows.Forms.TextBox()
        Me.lblDeviceName = New System.Windows.Forms.Label()
        Me.txtDeviceName = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.rtbChecks = New System.Windows.Forms.RichTextBox()
        Me.lblError = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblInstallPath)
        Me.GroupBox1.Controls.Add(Me.txtInstallPath)
        Me.GroupBox1.Controls.Add(Me.lblDBServer)
        Me.GroupBox1.Controls.Add(Me.txtDBServer)
        Me.GroupBox1.Controls.Add(Me.lblLMServer)
        Me.GroupBox1.Controls.Add(Me.txtLMServer)
        Me.GroupBox1.Controls.Add(Me.lblDatabase)
        Me.GroupBox1.Controls.Add(Me.txtDatabase)
        Me.GroupBox1.Controls.Add(Me.lblDailyPostMinutes)
        Me.GroupBox1.Controls.Add(Me.txtDailyPostMinutes)
        Me.GroupBox1.Controls.Add(Me.lblDailyPostStart)
        Me.GroupBox1.Controls.Add(Me.txtDailyPostStart)
        Me.GroupBox1.Controls.Add(Me.lblDailyPostStop)
        Me.GroupBox1.Controls.Add(Me.txtDailyPostStop)
        Me.GroupBox1.Controls.Add(Me.lblLastUpdate)
        Me.GroupBox1.Controls.Add(Me.txtLastUpdate)
        Me.GroupBox1.Controls.Add(Me.lbl64BitOS)
        Me.GroupBox1.Controls.Add(Me.txt64BitOS)
        Me.GroupBox1.Controls.Add(Me.lblDeviceName)
        Me.GroupBox1.Controls.Add(Me.txtDeviceName)
        Me.GroupBox1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(460, 316)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Registry Settings"
        '
        'lblInstallPath
        '
        Me.lblInstallPath.AutoSize = True
        Me.lblInstallPath.Location = New System.Drawing.Point(6, 25)
        Me.lblInstallPath.Name = "lblInstallPath"
        Me.lblInstallPath.Size = New System.Drawing.Size(120, 13)
        Me.lblInstallPath.TabIndex = 0
        Me.lblInstallPath.Text = "Install Path:"
        '
        'txtInstallPath
        '
        Me.txtInstallPath.Location = New System.Drawing.Point(140, 22)
        Me.txtInstallPath.Name = "txtInstallPath"
        Me.txtInstallPath.Size = New System.Drawing.Size(310, 20)
        Me.txtInstallPath.TabIndex = 1
        '
        'lblDBServer
        '
        Me.lblDBServer.AutoSize = True
        Me.lblDBServer.Location = New System.Drawing.Point(6, 54)
        Me.lblDBServer.Name = "lblDBServer"
        Me.lblDBServer.Size = New System.Drawing.Size(120, 13)
        Me.lblDBServer.TabIndex = 2
        Me.lblDBServer.Text = "DB Server:"
        '
        'txtDBServer
        '
        Me.txtDBServer.Location = New System.Drawing.Point(140, 51)
        Me.txtDBServer.Name = "txtDBServer"
        Me.txtDBServer.Size = New System.Drawing.Size(310, 20)
        Me.txtDBServer.TabIndex = 3
        '
        'lblLMServer
        '
        Me.lblLMServer.AutoSize = True
        Me.lblLMServer.Location = New System.Drawing.Point(6, 83)
        Me.lblLMServer.Name = "lblLMServer"
        Me.lblLMServer.Size = New System.Drawing.Size(120, 13)
        Me.lblLMServer.TabIndex = 4
        Me.lblLMServer.Text = "Lock Manager:"
        '
        'txtLMServer
        '
        Me.txtLMServer.Location = New System.Drawing.Point(140, 80)
        Me.txtLMServer.Name = "txtLMServer"
        Me.txtLMServer.Size = New System.Drawing.Size(310, 20)
        Me.txtLMServer.TabIndex = 5
        '
        'lblDatabase
        '
        Me.lblDatabase.AutoSize = True
        Me.lblDatabase.Location = New System.Drawing.Point(6, 112)
        Me.lblDatabase.Name = "lblDatabase"
        Me.lblDatabase.Size = New System.Drawing.Size(120, 13)
        Me.lblDatabase.TabIndex = 6
        Me.lblDatabase.Text = "Database Name:"
        '
        'txtDatabase
        '
        Me.txtDatabase.Location = New System.Drawing.Point(140, 109)
        Me.txtDatabase.Name = "txtDatabase"
        Me.txtDatabase.Size = New System.Drawing.Size(310, 20)
        Me.txtDatabase.TabIndex = 7
        '
        'lblDailyPostMinutes
        '
        Me.lblDailyPostMinutes.AutoSize = True
        Me.lblDailyPostMinutes.Location = New System.Drawing.Point(6, 141)
        Me.lblDailyPostMinutes.Name = "lblDailyPostMinutes"
        Me.lblDailyPostMinutes.Size = New System.Drawing.Size(120, 13)
        Me.lblDailyPostMinutes.TabIndex = 8
        Me.lblDailyPostMinutes.Text = "Daily Post Minutes:"
        '
        'txtDailyPostMinutes
        '
        Me.txtDailyPostMinutes.Location = New System.Drawing.Point(140, 138)
        Me.txtDailyPostMinutes.Name = "txtDailyPostMinutes"
        Me.txtDailyPostMinutes.Size = New System.Drawing.Size(310, 20)
        Me.txtDailyPostMinutes.TabIndex = 9
        '
        'lblDailyPostStart
        '
        Me.lblDailyPostStart.AutoSize = True
        Me.lblDailyPostStart.Location = New System.Drawing.Point(6, 170)
        Me.lblDailyPostStart.Name = "lblDailyPostStart"
        Me.lblDailyPostStart.Size = New System.Drawing.Size(120, 13)
        Me.lblDailyPostStart.TabIndex = 10
        Me.lblDailyPostStart.Text = "Daily Post Start:"
        '
        'txtDailyPostStart
        '
        Me.txtDailyPostStart.Location = New System.Drawing.Point(140, 167)
        Me.txtDailyPostStart.Name = "txtDailyPostStart"
        Me.txtDailyPostStart.Size = New System.Drawing.Size(310, 20)
        Me.txtDailyPostStart.TabIndex = 11
        '
        'lblDailyPostStop
        '
        Me.lblDailyPostStop.AutoSize = True
        Me.lblDailyPostStop.Location = New System.Drawing.Point(6, 199)
        Me.lblDailyPostStop.Name = "lblDailyPostStop"
        Me.lblDailyPostStop.Size = New System.Drawing.Size(120, 13)
        Me.lblDailyPostStop.TabIndex = 12
        Me.lblDailyPostStop.Text = "Daily Post Stop:"
        '
        'txtDailyPostStop
        '
        Me.txtDailyPostStop.Location = New System.Drawing.Point(140, 196)
        Me.txtDailyPostStop.Name = "txtDailyPostStop"
        Me.txtDailyPostStop.Size = New System.Drawing.Size(310, 20)
        Me.txtDailyPostStop.TabIndex = 13
        '
        'lblLastUpdate
        '
        Me.lblLastUpdate.AutoSize = True
        Me.lblLastUpdate.Location = New System.Drawing.Point(6, 228)
        Me.lblLastUpdate.Name = "lblLastUpdate"
        Me.lblLastUpdate.Size = New System.Drawing.Size(120, 13)
        Me.lblLastUpdate.TabIndex = 14
        Me.lblLastUpdate.Text = "Last Update Installed:"
        '
        'txtLastUpdate
        '
        Me.txtLastUpdate.Location = New System.Drawing.Point(140, 225)
        Me.txtLastUpdate.Name = "txtLastUpdate"
        Me.txtLastUpdate.Size = New System.Drawing.Size(310, 20)
        Me.txtLastUpdate.TabIndex = 15
        '
        'lbl64BitOS
        '
        Me.lbl64BitOS.AutoSize = True
        Me.lbl64BitOS.Location = New System.Drawing.Point(6, 257)
        Me.lbl64BitOS.Name = "lbl64BitOS"
        Me.lbl64BitOS.Size = New System.Drawing.Size(120, 13)
        Me.lbl64BitOS.TabIndex = 16
        Me.lbl64BitOS.Text = "64-Bit OS:"
        '
        'txt64BitOS
        '
        Me.txt64BitOS.Location = New System.Drawing.Point(140, 254)
        Me.txt64BitOS.Name = "txt64BitOS"
        Me.txt64BitOS.ReadOnly = True
        Me.txt64BitOS.Size = New System.Drawing.Size(310, 20)
        Me.txt64BitOS.TabIndex = 17
        '
        'lblDeviceName
        '
        Me.lblDeviceName.AutoSize = True
        Me.lblDeviceName.Location = New System.Drawing.Point(6, 286)
        Me.lblDeviceName.Name = "lblDeviceName"
        Me.lblDeviceName.Size = New System.Drawing.Size(120, 13)
        Me.lblDeviceName.TabIndex = 18
        Me.lblDeviceName.Text = "Computer Name:"
        '
        'txtDeviceName
        '
        Me.txtDeviceName.Location = New System.Drawing.Point(140, 283)
        Me.txtDeviceName.Name = "txtDeviceName"
        Me.txtDeviceName.ReadOnly = True
        Me.txtDeviceName.Size = New System.Drawing.Size(310, 20)
        Me.txtDeviceName.TabIndex = 19
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.rtbChecks)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 334)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(460, 150)
        Me.GroupBox2.TabIndex = 20
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Validity Checks"
        '
        'rtbChecks
        '
        Me.rtbChecks.Location = New System.Drawing.Point(6, 19)
        Me.rtbChecks.Name = "rtbChecks"
        Me.rtbChecks.ReadOnly = True
        Me.rtbChecks.Size = New System.Drawing.Size(448, 125)
        Me.rtbChecks.TabIndex = 0
        Me.rtbChecks.Text = ""
        '
        'lblError
        '
        Me.lblError.ForeColor = System.Drawing.Color.Red
        Me.lblError.Location = New System.Drawing.Point(12, 490)
        Me.lblError.Name = "lblError"
        Me.lblError.Size = New System.Drawing.Size(298, 45)
        Me.lblError.TabIndex = 21
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(316, 490)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 22
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(397, 490)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 23
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmSLRegistry
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(484, 541)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.lblError)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSLRegistry"
        Me.Text = "SupplyLogic - Registry Settings"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblInstallPath As System.Windows.Forms.Label
    Friend WithEvents txtInstallPath As System.Windows.Forms.TextBox
    Friend WithEvents lblDBServer As System.Windows.Forms.Label
    Friend WithEvents txtDBServer As System.Windows.Forms.TextBox
    Friend WithEvents lblLMServer As System.Windows.Forms.Label
    Friend WithEvents txtLMServer As System.Windows.Forms.TextBox
    Friend WithEvents lblDatabase As System.Windows.Forms.Label
    Friend WithEvents txtDatabase As System.Windows.Forms.TextBox
    Friend WithEvents lblDailyPostMinutes As System.Windows.Forms.Label
    Friend WithEvents txtDailyPostMinutes As System.Windows.Forms.TextBox
    Friend WithEvents lblDailyPostStart As System.Windows.Forms.Label
    Friend WithEvents txtDailyPostStart As System.Windows.Forms.TextBox
    Friend WithEvents lblDailyPostStop As System.Windows.Forms.Label
    Friend WithEvents txtDailyPostStop As System.Windows.Forms.TextBox
    Friend WithEvents lblLastUpdate As System.Windows.Forms.Label
    Friend WithEvents txtLastUpdate As System.Windows.Forms.TextBox
    Friend WithEvents lbl64BitOS As System.Windows.Forms.Label
    Friend WithEvents txt64BitOS As System.Windows.Forms.TextBox
    Friend WithEvents lblDeviceName As System.Windows.Forms.Label
    Friend WithEvents txtDeviceName As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents rtbChecks As System.Windows.Forms.RichTextBox
    Friend WithEvents lblError As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class

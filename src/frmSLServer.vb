''' <summary>
''' Setup console form. Each button runs one step on its own, and every step reports its outcome as
''' text in rtbLog rather than returning a status.
''' </summary>
Public Class frmSLServer
    ''' <summary>
    ''' Holds the message of the most recent caught exception. It is overwritten by each handler
    ''' that fails and is never cleared.
    ''' </summary>
    Dim mstrError As String = ""

    Private Sub btnClearLog_Click(sender As Object, e As EventArgs) Handles btnClearLog.Click
        'Clear the log
        ClearLog()
    End Sub

    Private Sub ClearLog()
        Try
            rtbLog.Text = ""

        Catch ex As Exception
            MsgBox(ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Appends one line to the log. Passing True for pblnClearLog wipes the log first, so each
    ''' section header starts a fresh view. The whole text is rebuilt on every call.
    ''' </summary>
    Private Sub AddToLog(ByVal pstrMessage As String, Optional ByVal pblnClearLog As Boolean = False)
        Try
            'Clear log if asked
            If pblnClearLog Then
                rtbLog.Text = ""

            End If

            'Add new message
            rtbLog.Text += pstrMessage + vbCrLf

        Catch ex As Exception
            MsgBox(ex.Message)

        End Try

    End Sub

    Private Sub frmSLServer_Load(sender As Object, e As EventArgs) Handles Me.Load
        'Start app
        RefreshUI()

    End Sub

    Private Sub RefreshUI()

    End Sub

    Private Sub btnFolders_Click(sender As Object, e As EventArgs) Handles btnFolders.Click
        'Create the folder structure for installation
        AddToLog(objSLRegistry.CheckFolderStructure())

    End Sub

    ''' <summary>
    ''' This handler has no outer Try, so only the folder creation below is guarded. Exceptions from
    ''' the download or unzip calls leave the handler.
    ''' </summary>
    Private Sub btnSQLDownload_Click(sender As Object, e As EventArgs) Handles btnSQLDownload.Click
        'Download other software
        AddToLog("***", True)
        AddToLog("*** Download Server Software")
        AddToLog("***")

        'Check to see if the files are already downloaded
        Dim strMessage As String = ""
        Dim strZipFile As String = ""
        ' The zip name comes from the registry object's settings. The existence check below only
        ' changes the prompt wording, not what happens next.
        strZipFile = objSLRegistry.strSLInstallCDPath + "\" + objSLRegistry.strSQLServer2019Filename

        'Check for the zip file
        If System.IO.File.Exists(strZipFile) Then
            strMessage = "The SQL server installation files arleady exist on this device. Do you want to download again?"

        Else
            strMessage = "Do you want to download the SQL server installation files on this device?"

        End If

        'Ask whether to start download
        If MsgBox(strMessage, vbOKCancel, "Download Installation Files?") = vbOK Then
            ' The returned string is logged as is, whether it reports success or failure.
            AddToLog(objSLRegistry.DownloadSQLServer2019())

        Else
            'Canceled
            AddToLog("Download canceled by user.")

        End If

        'Unzip software in the install folder
        AddToLog("***", True)
        ' The unzip step runs whether the download was confirmed or canceled. An already present
        ' zip is therefore unpacked again.
        AddToLog("*** Unzip SQL Software")
        AddToLog("***")

        'Get the unzip folder
        Dim strUnzipFolder As String = ""
        ' Every ".zip" in the path is removed, not just the extension. For example,
        ' "C:\Install\SQL2019.zip" gives the folder "C:\Install\SQL2019".
        strUnzipFolder = strZipFile.Replace(".zip", "")

        'Check for the unzipped folder
        If Not System.IO.Directory.Exists(strUnzipFolder) Then
            'Create the folder
            Try
                System.IO.Directory.CreateDirectory(strUnzipFolder)

            Catch ex As Exception
                ' A failed folder create is logged and the unzip is still attempted.
                AddToLog("***" + ex.Message)

            End Try

        End If

        'Unzip the files to the install folder
        AddToLog(objSLRegistry.UnZip(strZipFile, strUnzipFolder))

    End Sub

    ''' <summary>
    ''' The folder check runs before the prompt, so the user is never asked to install from a
    ''' missing folder.
    ''' </summary>
    Private Sub btnSQLInstall_Click(sender As Object, e As EventArgs) Handles btnSQLInstall.Click
        'Run the MS SQL installer
        Try
            'Section header
            AddToLog("***", True)
            AddToLog("*** Install SQL Server Software")
            AddToLog("***")

            'File to install
            Dim strInstallFile As String = ""
            ' The installer name is fixed here. Only the folder comes from the registry object.
            strInstallFile = objSLRegistry.strSLInstallCDSQLServerPath + "\SQLEXPR_x64_ENU.exe"

            'Make sure the install folder exists before prompting
            If Not System.IO.Directory.Exists(objSLRegistry.strSLInstallCDSQLServerPath) Then
                'Folder does not exist
                AddToLog("*** Can't find install folder, please download and unzip again.")

                'Exit the sub
                Exit Sub

            End If

            'Ask whether to start install
            If MsgBox("Do you want to install the SQL server software now?", MsgBoxStyle.YesNo, "Install software?") = MsgBoxResult.Yes Then

                'Track process id
                Dim intPID As Integer = 0
                Dim proInstall As Process

                'Start installation process
                proInstall = Process.Start(strInstallFile)
                ' WaitForExit below runs on the UI thread, so the form stays unresponsive until
                ' the installer closes.
                intPID = proInstall.Id

                'Alert user
                AddToLog("Install started, follow on screen installation prompts. (PID: " + intPID.ToString + ")")

                'Wait for exit
                proInstall.WaitForExit()

                'Track exit code
                Dim intExitCode As Integer = -1

                'Read exit code
                If proInstall.HasExited Then
                    ' After WaitForExit, HasExited is true, so the -1 default only remains if the
                    ' process has not exited.
                    intExitCode = proInstall.ExitCode

                End If

                'Alert user
                AddToLog("Install finished with exit code " & intExitCode)
                proInstall.Dispose()

            Else
                'Canceled
                AddToLog("Install canceled by user.")

            End If

        Catch ex As Exception
            mstrError = ex.Message
            AddToLog(mstrError)

        End Try
    End Sub

    ''' <summary>
    ''' Same flow as the SQL download, but the whole body is inside a Try and any error goes to the
    ''' log.
    ''' </summary>
    Private Sub btnSLDownload_Click(sender As Object, e As EventArgs) Handles btnSLDownload.Click
        'Download the server software
        Try
            'Download and unzip the install files
            AddToLog("***", True)
            AddToLog("*** Download Server Software")
            AddToLog("***")

            'Check to see if the files are already downloaded
            Dim strMessage As String = ""
            Dim strZipFile As String = ""
            ' The zip name comes from the registry object's settings. The existence check below
            ' only changes the prompt wording.
            strZipFile = objSLRegistry.strSLInstallCDPath + "\" + objSLRegistry.strSLServerSoftwareFilename

            'Check for the zip file
            If System.IO.File.Exists(strZipFile) Then
                strMessage = "The server installation files arleady exist on this device. Do you want to download again?"

            Else
                strMessage = "Do you want to download the server installation files to on this device?"

            End If

            'Ask whether to start download
            If MsgBox(strMessage, vbOKCancel, "Download Installation Files?") = vbOK Then
                AddToLog(objSLRegistry.DownloadServerSoftware())

            Else
                'Canceled
                AddToLog("Download canceled by user.")

            End If

            'Unzip software in the install folder
            AddToLog("***", True)
            AddToLog("*** Unzip Server Software")
            AddToLog("***")

            'Get the unzip folder
            Dim strUnzipFolder As String = ""
            ' Every ".zip" in the path is removed. For example, "C:\Install\Server.zip" gives
            ' "C:\Install\Server".
            strUnzipFolder = strZipFile.Replace(".zip", "")

            'Check for the unzipped folder
            If Not System.IO.Directory.Exists(strUnzipFolder) Then
                'Create the folder
                Try
                    System.IO.Directory.CreateDirectory(strUnzipFolder)

                Catch ex As Exception
                    AddToLog("***" + ex.Message)

                End Try

            End If

            'Unzip the files to the install folder
            AddToLog(objSLRegistry.UnZip(strZipFile, strUnzipFolder))

        Catch ex As Exception
            mstrError = ex.Message
            AddToLog(mstrError)

        End Try

    End Sub

    ''' <summary>
    ''' Mirrors the SQL install, except that Setup.exe is launched from the server install folder.
    ''' </summary>
    Private Sub btnSLInstall_Click(sender As Object, e As EventArgs) Handles btnSLInstall.Click
        'Install the server software
        Try
            'Install the software
            AddToLog("***", True)
            AddToLog("*** Install Server Software")
            AddToLog("***")

            'File to install
            Dim strInstallFile As String = ""
            strInstallFile = objSLRegistry.strSLInstallCDServerPath + "\Setup.exe"

            'Make sure the install folder exists before prompting
            If Not System.IO.Directory.Exists(objSLRegistry.strSLInstallCDServerPath) Then
                'Folder does not exist
                AddToLog("*** Can't find install folder, please download and unzip again.")

                'Exit the sub
                Exit Sub

            End If

            'Ask whether to start install
            If MsgBox("Do you want to install the server software now?", MsgBoxStyle.YesNo, "Install software?") = MsgBoxResult.Yes Then

                'Track process id
                Dim intPID As Integer = 0
                Dim proInstall As Process

                'Start installation process
                proInstall = Process.Start(strInstallFile)
                ' The wait below blocks the UI thread until Setup.exe exits.
                intPID = proInstall.Id

                'Alert user
                AddToLog("Install started, follow on screen installation prompts. (PID: " + intPID.ToString + ")")

                'Wait for exit
                proInstall.WaitForExit()

                'Track exit code
                Dim intExitCode As Integer = -1

                'Read exit code
                If proInstall.HasExited Then
                    ' The -1 default only remains if the process has not exited.
                    intExitCode = proInstall.ExitCode

                End If

                'Alert user
                AddToLog("Install finished with exit code " & intExitCode)
                proInstall.Dispose()

            Else
                'Canceled
                AddToLog("Install canceled by user.")

            End If


        Catch ex As Exception
            mstrError = ex.Message
            AddToLog(mstrError)

        End Try
    End Sub

    ''' <summary>
    ''' The values logged here are read before the dialog opens. Changes made in it only show after
    ''' pressing the button again.
    ''' </summary>
    Private Sub btnSettings_Click(sender As Object, e As EventArgs) Handles btnSettings.Click
        'Ask whether to modify settings and then update if so
        Try
            'INSTALLER Config
            AddToLog("***", True)
            AddToLog("*** Connect to Server")
            AddToLog("***")

            AddToLog(" ")
            AddToLog("64-Bit OS:      " & vbTab & objSLRegistry.bln64bitOS)
            AddToLog("Computer Name:  " & vbTab & objSLRegistry.strDeviceName)
            AddToLog(" ")
            AddToLog("*** Server Information")
            AddToLog("DB Server:        " & vbTab & objSLRegistry.strDBServer)
            AddToLog("LM Server:        " & vbTab & objSLRegistry.strLMServer)
            AddToLog("Server Name:        " & vbTab & objSLRegistry.strServerName)
            AddToLog("Install Type:       " & vbTab & objSLRegistry.strInstallType)
            AddToLog("Database:         " & vbTab & objSLRegistry.strDatabase)

            ' Declining only logs a message. No registry values are touched.
            If MsgBox("Do you want to change these settings now?", MsgBoxStyle.YesNo, "Change Registry Settings?") = MsgBoxResult.Yes Then
                'Repair registry keys
                Dim objfrmRegistry As New frmSLRegistry
                ' ShowDialog blocks until the settings form is closed by the user.
                objfrmRegistry.ShowDialog()
                objfrmRegistry.Close()

            Else
                AddToLog("Settings not changed.")

            End If

        Catch ex As Exception
            mstrError = ex.Message
            AddToLog(mstrError)
        End Try

    End Sub

    Private Sub btnDBDownload_Click(sender As Object, e As EventArgs) Handles btnDBDownload.Click
    End Sub

    Private Sub btnDBRestore_Click(sender As Object, e As EventArgs) Handles btnDBRestore.Click
    End Sub

    Private Sub btnUpdate_Click(sender As Object, e As EventArgs) Handles btnUpdate.Click
        'Update to the most recent version of the software
        Try
            'Show the update form
            Dim objUpdateForm As New frmSLUpdate
            ' ShowDialog blocks until the update form is closed by the user.
            objUpdateForm.ShowDialog()
            objUpdateForm.Close()

        Catch ex As Exception
            mstrError = ex.Message
            AddToLog(mstrError)
        End Try

    End Sub

    ''' <summary>
    ''' Both shortcuts point at the same application path and differ only by name. The result of
    ''' each call is logged separately.
    ''' </summary>
    Private Sub btnIcons_Click(sender As Object, e As EventArgs) Handles btnIcons.Click
        'Create desktop icons
        Try
            'Section header
            AddToLog("***", True)
            AddToLog("*** Create Shortcuts")
            AddToLog("***")
            AddToLog(" ")

            'Create the shortcuts
            AddToLog(objSLRegistry.CreateShortcut(objSLRegistry.strSLApplicationPath, "SupplyLogic"))
            AddToLog(objSLRegistry.CreateShortcut(objSLRegistry.strSLApplicationPath, "POS2"))

        Catch ex As Exception
            mstrError = ex.Message
            AddToLog(mstrError)

        End Try

    End Sub

    ''' <summary>
    ''' Closing this form ends the console when it is the startup form.
    ''' </summary>
    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        'Exit out of the configuration options
        Try
            'End the software
            Close()

        Catch ex As Exception
            mstrError = ex.Message
            AddToLog(mstrError)

        End Try

    End Sub

End Class

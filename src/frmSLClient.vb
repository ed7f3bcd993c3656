' Guides a person through setting up client software on a device, one button per step, with a
' rich-text box as the running log. Each step handler clears the log, writes that step's numbered
' instructions, and then either does the work through objSLRegistry or launches another program.
' Results that come back as strings are appended to the log. Exceptions are caught in each
' handler, kept in mstrError and shown in the log, so one failed step does not close the form. The
' buttons are meant to be used in order (download, unzip, install, folder security, folder
' structure, settings, update, shortcuts, logon), but the code does not enforce that order.
Imports System.IO
Imports System.IO.Compression

Public Class frmSLClient
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Holds the message of the most recent exception caught by a button handler. It is only
    ''' written here, and the same text is also sent to the log.
    ''' </summary>
    Private mstrError As String = ""

    Private Sub btnClearLog_Click(sender As Object, e As EventArgs) Handles btnClearLog.Click
        ClearLog()
    End Sub

    ''' <summary>
    ''' Empties the log box. A failure is shown in a message box rather than logged, because the log
    ''' itself is what failed.
    ''' </summary>
    Private Sub ClearLog()
        Try
            Me.rtbLog.Text = ""

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Appends one line to the log and can optionally empty it first. Every step handler passes
    ''' True on its first call, so each button starts with a log that shows only its own step.
    ''' </summary>
    Private Sub AddToLog(pstrMessage As String, Optional pblnClearLog As Boolean = False)
        Try
            If pblnClearLog = True Then
                Me.rtbLog.Text = ""

            End If
            ' Rebuilds the whole Text with the message plus CR LF. For example, "***" followed by
            ' "ok" leaves "***\r\nok\r\n", so each entry stays on its own line.
            Me.rtbLog.Text += pstrMessage + vbCrLf

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub frmSLClient_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        RefreshUI()

    End Sub

    Private Sub RefreshUI()

    End Sub

    Private Sub btnDownloadSLC_Click(sender As Object, e As EventArgs) Handles btnDownloadSLC.Click
        Dim strMsg As String = ""

        Try
            AddToLog("***", True)
            AddToLog("*** Download Client Software", False)
            AddToLog("***", False)
            AddToLog("1. Verify there is a 'c:\SLInstallCD' folder, this is the root folder. ", False)
            AddToLog("2. Click the 'Download Client Software' button. ", False)
            AddToLog("3. Verify the SLC-Install-2020.zip file is in the root folder. ", False)
            AddToLog("***", False)

            strMsg = ""
            ' The existence check only changes the wording of the prompt. In both cases, choosing
            ' OK downloads again.
            If File.Exists(objSLRegistry.strSLInstallCDPath + "\" + objSLRegistry.strSLClientSoftwareFilename) = True Then
                strMsg = "The client installation files arleady exist on this device. Do you want to download again?"

            Else
                strMsg = "Do you want to download the client installation files to on this device?"

            End If

            If MsgBox(strMsg, MsgBoxStyle.OkCancel, "Download Installation Files?") = MsgBoxResult.Ok Then
                ' The string returned by DownloadClientSoftware is written straight to the log as
                ' the outcome of the download.
                AddToLog(objSLRegistry.DownloadClientSoftware)
            Else
                AddToLog("Download canceled by user.")
            End If

        Catch ex As Exception
            mstrError = ex.Message
            AddToLog(mstrError)
        End Try
    End Sub

    Private Sub btnUnzipSLC_Click(sender As Object, e As EventArgs) Handles btnUnzipSLC.Click
        Dim strLoc As String = ""
        Dim strFolder As String = ""

        Try
            AddToLog("***", True)
            AddToLog("*** Unzip Client Software", False)
            AddToLog("***", False)
            AddToLog("1. Click the 'Unzip Client Software' button. ", False)
            AddToLog("2. Verify the SLC-Install-2020 folder exists in the root folder. ", False)
            AddToLog("***", False)

            strLoc = ""
            ' The zip path is the install root joined with the client file name, separated by a
            ' backslash.
            strLoc = objSLRegistry.strSLInstallCDPath + "\" + objSLRegistry.strSLClientSoftwareFilename

            strFolder = ""
            ' The target folder is the zip path with every ".zip" removed. For example,
            ' "C:\Root\pkg.zip" gives "C:\Root\pkg", so the archive unpacks beside itself into a
            ' folder of the same base name.
            strFolder = strLoc.Replace(".zip", "")

            If Directory.Exists(strFolder) = False Then
                Try
                    ' If the folder cannot be created, the error is logged with a "***" prefix and
                    ' control still goes on to UnZip, which reports its own result.
                    Directory.CreateDirectory(strFolder)

                Catch ex As Exception
                    AddToLog("***" + ex.Message)

                End Try
            End If

            ' UnZip receives the archive path and the target folder, and its returned text becomes
            ' the next log line.
            Call AddToLog(objSLRegistry.UnZip(strLoc, strFolder), False)

        Catch ex As Exception
            mstrError = ex.Message
            AddToLog(mstrError)
        End Try
    End Sub

    Private Sub btnInstallSLC_Click(sender As Object, e As EventArgs) Handles btnInstallSLC.Click
        Dim strLoc As String = ""
        Dim intPID As Integer = 0
        Dim intStatus As Integer = -1

        Try
            AddToLog("***", True)
            AddToLog("*** Install Client Software", False)
            AddToLog("***", False)
            AddToLog("1. Click the 'Install Client Software' button. This will run the Setup.exe file.", False)
            AddToLog("2. Install using the default. ", False)
            AddToLog("3. When the screen color turns TEAL, right-click the 2nd COMPUTER ICON in the task bar and select Close Window. ", False)
            AddToLog("4. Installation will continue and screen will turn blue. ", False)
            AddToLog("5. If prompted, click YES to keep any files newer than the ones you're installing. ", False)
            AddToLog("***", False)

            strLoc = ""
            strLoc = objSLRegistry.strSLInstallCDClientPath + "\Setup.exe"
            ' A missing client folder is reported in the log. Control then continues to the
            ' install prompt.
            If Directory.Exists(objSLRegistry.strSLInstallCDClientPath) = False Then
                AddToLog("*** Can't find install folder, please download and unzip again.")

            End If

            If MsgBox("Do you want to install the client software now?", MsgBoxStyle.YesNo, "Install software?") = MsgBoxResult.Yes Then
                intPID = 0
                ' Process.Start runs Setup.exe from the client folder. The returned Process object
                ' supplies the PID that is logged and is then used to wait for the installer.
                Dim Proc As Process = System.Diagnostics.Process.Start(strLoc)
                intPID = Proc.Id
                AddToLog("Install started, follow on screen installation prompts. (PID: " + intPID.ToString + ")")

                ' WaitForExit blocks the form's thread until the installer ends, so the form does
                ' not respond to input while setup runs.
                Proc.WaitForExit()

                intStatus = -1
                ' After WaitForExit the process has ended, so ExitCode is read. intStatus stays -1
                ' only if HasExited reports False.
                If Proc.HasExited = True Then
                    intStatus = Proc.ExitCode

                End If

                AddToLog("Install finished with exit code " & intStatus)
                ' Releases the handle held by the Process object once the exit code has been read.
                Proc.Dispose()
            End If

        Catch ex As Exception
            mstrError = ex.Message
            AddToLog(mstrError)
        End Try
    End Sub

    ''' <summary>
    ''' Gives only manual instructions for granting full control on the install folder. No
    ''' permissions are changed in code.
    ''' </summary>
    Private Sub BtnFolderSecurity_Click(sender As Object, e As EventArgs) Handles BtnFolderSecurity.Click
        Try
            AddToLog("***", True)
            AddToLog("*** Folder Security (MANUAL PROCESS)", False)
            AddToLog("***", False)
            AddToLog("1. Verify there is a 'c:\Program Files (x86)\WelvaZo' folder. ", False)
            AddToLog("2. Open File Explorer and highlight this folder. ", False)
            AddToLog("3. Right-click the folder and select PROPERTIES. ", False)
            AddToLog("4. Click the Security tab and the Edit button. ", False)
            AddToLog("5. Highlight 'Users (...)' and make sure Full Control is checked in the Allow column. ", False)
            AddToLog("6. Click Apply and OK until the screen is closed. ", False)
            AddToLog("***", False)
            AddToLog("*** NOTE: you will get errors in future steps if you don't do this one.", False)
            AddToLog("***")

        Catch ex As Exception
            mstrError = ex.Message
            AddToLog(mstrError)
        End Try
    End Sub

    Private Sub btnFolders_Click(sender As Object, e As EventArgs) Handles btnFolders.Click
        Try
            AddToLog("***", True)
            AddToLog("*** Folder Structure", False)
            AddToLog("***", False)
            AddToLog("1. Click the 'Folder Structure' button to create the folder SL needs. ", False)
            AddToLog("2. Verify there are no permissions errors in the follow log entries. ", False)
            AddToLog("3. Verify folder security if you do receive permission errors. ", False)
            AddToLog("***", False)

            ' CheckFolderStructure returns text describing the folders it checked or created.
            ' Permission errors appear there, which is why step 3 points back to the folder
            ' security step.
            AddToLog(objSLRegistry.CheckFolderStructure)

        Catch ex As Exception
            mstrError = ex.Message
            AddToLog(mstrError)
        End Try
    End Sub

    Private Sub btnSettings_Click(sender As Object, e As EventArgs) Handles btnSettings.Click
        Dim strAppLoc As String

        Try
            AddToLog("***", True)
            AddToLog("*** Connect to Server (MANUAL PROCESS) ")
            AddToLog("***")
            AddToLog("1. Find and run the SLUtilities.exe file in the WelvaZo\Application folder. ")
            AddToLog("2. Click the Registry Settings button. ")
            AddToLog("3. Verify the Database Server is correct: [Server Name]\[SQL Instance] ", False)
            AddToLog("4. Verify the Lock Manager is correct: [Server Name]  ", False)
            AddToLog("5. Verify the Database Name is 'Shakespeare'. ", False)
            AddToLog("6. Verify the Last Update Install is 1. ", False)
            AddToLog("7. Verify the install path is correct: 'C:\Program Files (x86)\WelvaZo' ", False)
            AddToLog("*** NOTE: change any setting as needed and click the OK button to continue. ", False)
            AddToLog("8. Exit and repeat the process by right-clicking the WelvaZoUtilities.exe file and selecting 'Run as Administrator'. ", False)
            AddToLog("***", False)
            AddToLog(" ", False)
            ' Concatenating with & turns the Boolean into "True" or "False" in the log line.
            AddToLog("64-Bit OS:      " & vbTab & objSLRegistry.bln64bitOS, False)
            AddToLog("Computer Name:  " & vbTab & objSLRegistry.strDeviceName, False)
            AddToLog(" ", False)

            AddToLog("*** Server Information", False)
            AddToLog("DB Server:        " & vbTab & objSLRegistry.strDBServer, False)
            AddToLog("LM Server:        " & vbTab & objSLRegistry.strLMServer, False)
            AddToLog("Server Name:        " & vbTab & objSLRegistry.strServerName, False)
            AddToLog("Install Type:       " & vbTab & objSLRegistry.strInstallType, False)
            AddToLog("Database:         " & vbTab & objSLRegistry.strDatabase, False)
            AddToLog("***", False)

            ' Builds the path to the utilities program in the application folder, which is where
            ' step 1 tells the user to look.
            strAppLoc = objSLRegistry.strSLApplicationPath + "\SLUtilities.exe"
            ' Shell starts the program with normal focus and returns without waiting, so the
            ' instructions and settings stay visible while it runs.
            Shell(strAppLoc, AppWinStyle.NormalFocus)

        Catch ex As Exception
            mstrError = ex.Message
            AddToLog(mstrError)
        End Try
    End Sub

    Private Sub btnUpdate_Click(sender As Object, e As EventArgs) Handles btnUpdate.Click
        Try
            AddToLog("***", True)
            AddToLog("*** Update to Latest Version ")
            AddToLog("***")
            AddToLog("1. Click the 'Update Software' button. ")
            AddToLog("2. Verify the Update program opens. ")
            AddToLog("***", False)

            ' ShowDialog is modal and returns only after the update form is closed. Close and
            ' clearing the reference then run on a form that is already dismissed.
            Dim frm As New frmSLUpdate
            frm.ShowDialog()
            frm.Close()
            frm = Nothing

        Catch ex As Exception
            mstrError = ex.Message
            AddToLog(mstrError)
        End Try
    End Sub

    Private Sub btnIcons_Click(sender As Object, e As EventArgs) Handles btnIcons.Click
        Try
            AddToLog("***", True)
            AddToLog("*** Create Shortcuts")
            AddToLog("***")
            AddToLog("1. Click the 'Create shortcuts' button. ")
            AddToLog("2. Verify the WelvaZo and POS2 icons are displayed on the Desktop. ")
            AddToLog("***", False)

            ' Both shortcuts are built from the same application path and differ only by name.
            ' Each call's returned text becomes its own log line.
            AddToLog(objSLRegistry.CreateShortcut(objSLRegistry.strSLApplicationPath, "WelvaZo"), False)
            AddToLog(objSLRegistry.CreateShortcut(objSLRegistry.strSLApplicationPath, "POS2"), False)

        Catch ex As Exception
            mstrError = ex.Message
            AddToLog(mstrError)
        End Try
    End Sub

    ''' <summary>
    ''' Only writes instructions for matching the client to the server. It performs no action.
    ''' </summary>
    Private Sub BtnManualUpdate_Click(sender As Object, e As EventArgs) Handles BtnManualUpdate.Click
        Try
            AddToLog("***", True)
            AddToLog("*** Update to Match Server (MANUAL) ")
            AddToLog("***")
            AddToLog("1. If the server can't be updated to the latest version then the client will have to be adjusted to match the server, this is a manual process. ")
            AddToLog("2. ... ")
            AddToLog("***", False)

        Catch ex As Exception
            mstrError = ex.Message
            AddToLog(mstrError)
        End Try
    End Sub

    Private Sub BtnSLLogon_Click(sender As Object, e As EventArgs) Handles BtnSLLogon.Click
        Dim strAppLoc As String

        Try
            AddToLog("***", True)
            AddToLog("*** Test Connection to SL ")
            AddToLog("***")
            AddToLog("1. Click the 'Logon to WelvaZo' button. ", False)
            AddToLog("2. Verify the Login screen opens and that your company name is displayed. ", False)
            AddToLog("3. Enter username and password to verify the connection was successful. ", False)
            AddToLog("4. Open up the Customer Maintenance screen to verify all is working correctly. ", False)
            AddToLog("***")

            ' Launches the main application executable so the logon can be checked by hand. Shell
            ' does not wait for it to exit.
            strAppLoc = objSLRegistry.strSLApplicationPath + "\WelvaZo.exe"
            Shell(strAppLoc, AppWinStyle.NormalFocus)

        Catch ex As Exception
            mstrError = ex.Message
            AddToLog(mstrError)
        End Try
    End Sub

    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        Try
            ' Closing the form ends this setup session. Any error raised while closing is logged
            ' like the other handlers.
            Me.Close()

        Catch ex As Exception
            mstrError = ex.Message
            AddToLog(mstrError)
        End Try
    End Sub

End Class

''' <summary>
''' Drives the client and server forms through their buttons and checks what each step writes to its
''' log, to disk or to the desktop. Each test presses buttons with PerformClick and answers any
''' prompts or dialogs through Answer, naming the buttons to press. It then asserts on the form's
''' log RichTextBox, on files under the install CD paths from objSLRegistry, or on shortcut files.
''' Downloaded bytes are compared with a fresh fetch from the configured site, so tests that call
''' UseSite need that site to be reachable. Shortcut files are read as text, matching the Name=value
''' lines that WshShortcut.Save writes.
''' </summary>
Public Class ClientServerTests
    ''' <summary>
    ''' Fetches a file straight from the configured download site to give the reference bytes a form
    ''' download must match. The setting is joined to the file name with no separator, so the
    ''' setting must already end with one.
    ''' </summary>
    Private Shared Function SiteBytes(ByVal pstrFile As String) As Byte()
        Using objClient As New System.Net.WebClient
            Return objClient.DownloadData(SLUpdate.My.MySettings.Default.strDownloadSite & pstrFile)
        End Using
    End Function

    <Fact>
    Public Sub ClientDownloadAsksThenDownloadsAndUnzips()
        UseSite()
        Dim strZip As String = objSLRegistry.strSLInstallCDPath & "\" & objSLRegistry.strSLClientSoftwareFilename
        ' Deleting the zip first makes the first click take the fresh-download path with its "Do
        ' you want to download" prompt, not the already-exists prompt.
        File.Delete(strZip)
        Using frm = Shown(Of frmSLClient)()
            Dim lstPrompts = Answer(Sub() frm.btnDownloadSLC.PerformClick(), "OK")
            Assert.StartsWith("Do you want to download", MessageOf(lstPrompts.Single))
            Assert.Contains("...software downloaded: C:\SLInstallCD\SLC-Install-2020.zip", frm.rtbLog.Text)
            Assert.Equal(SiteBytes("SLC-Install-2020.zip"), File.ReadAllBytes(strZip))

            ' The zip now exists, so the second click asks about the existing file. Answering
            ' Cancel must leave the cancel line as the last log text.
            lstPrompts = Answer(Sub() frm.btnDownloadSLC.PerformClick(), "Cancel")
            Assert.Contains("arleady exist", MessageOf(lstPrompts.Single))
            Assert.EndsWith("Download canceled by user." & vbCrLf, frm.rtbLog.Text)

            frm.btnUnzipSLC.PerformClick()
            Assert.Contains("...unzip complete.", frm.rtbLog.Text)
            Assert.True(File.Exists(Path.Combine(objSLRegistry.strSLInstallCDClientPath, "Setup.exe")))
            ' After unzipping, a download answered with OK still downloads over the existing zip
            ' and logs the same line.
            Answer(Sub() frm.btnDownloadSLC.PerformClick(), "OK")
            Assert.Contains("...software downloaded: C:\SLInstallCD\SLC-Install-2020.zip", frm.rtbLog.Text)

            ' Mono cannot start a program from a C:\ path, so the install ends in that message.
            Assert.Equal("Install software?", Answer(Sub() frm.btnInstallSLC.PerformClick(), "Yes").Single.Text)
            ' The install only has to find its folder, so the check is that no missing-folder
            ' message was logged. Failing to launch the installer is allowed.
            Assert.DoesNotContain("Can't find install folder", frm.rtbLog.Text)
        End Using
    End Sub

    <Theory>
    <InlineData("btnSQLDownload", "btnSQLInstall", "strSLInstallCDSQLServerPath", "SQLEXPR_x64_ENU.exe")>
    <InlineData("btnSLDownload", "btnSLInstall", "strSLInstallCDServerPath", "Setup.exe")>
    Public Sub ServerDownloadUnzipsWhereInstallLooks(ByVal pstrDownload As String, ByVal pstrInstall As String, ByVal pstrFolder As String, ByVal pstrInstaller As String)
        UseSite()
        Using frm = Shown(Of frmSLServer)()
            Answer(Sub() Button(frm, pstrDownload).PerformClick(), "OK")
            Assert.Contains("...unzip complete.", frm.rtbLog.Text)
            ' CallByName reads the registry property named in the test data, so each case checks
            ' the folder its own install button uses.
            Dim strFolder As String = CallByName(objSLRegistry, pstrFolder, CallType.Get)
            Assert.True(File.Exists(Path.Combine(strFolder, pstrInstaller)))

            ' Mono cannot start a program from a C:\ path, so the install ends in that message.
            Dim lstPrompts = Answer(Sub() Button(frm, pstrInstall).PerformClick(), "Yes")
            Assert.Equal("Install software?", lstPrompts.Single.Text)
            Assert.DoesNotContain("Can't find install folder", frm.rtbLog.Text)
        End Using
    End Sub

    Private Shared Function Button(ByVal pfrm As Form, ByVal pstrName As String) As Button
        ' Single throws if no button, or more than one, has that name, so a renamed control fails
        ' the test at lookup.
        Return AllControls(pfrm).OfType(Of Button).Single(Function(b) b.Name = pstrName)
    End Function

    <Fact>
    Public Sub DownloadFromAStoppedSiteLogsTheError()
        ' The site points at port 1 on the loopback address so the downloads fail. The Finally
        ' restores the normal site so later tests are not affected.
        UseSite("http://127.0.0.1:1/software/")
        Try
            Dim strFile As String = objSLRegistry.strSLInstallCDPath & "\" & objSLRegistry.strSQLServer2019Filename
            ' DownloadFile reports failure by returning False and leaving a message in
            ' modSLUpdate.strError. DownloadSQLServer2019 is then expected to show that same
            ' message after "*** " and not report a download.
            Assert.False(DownloadFile(SLUpdate.My.MySettings.Default.strDownloadSite & "SQLServer-2019.zip", strFile))
            Assert.NotEqual("", modSLUpdate.strError)
            Dim strResult As String = objSLRegistry.DownloadSQLServer2019()
            Assert.Contains("*** " & modSLUpdate.strError, strResult)
            Assert.DoesNotContain("downloaded", strResult)
        Finally
            UseSite()
        End Try
    End Sub

    <Theory>
    <InlineData(GetType(frmSLClient), "BtnFolderSecurity", "*** Folder Security (MANUAL PROCESS)")>
    <InlineData(GetType(frmSLClient), "BtnManualUpdate", "*** Update to Match Server (MANUAL)")>
    <InlineData(GetType(frmSLClient), "btnFolders", "\Application\Download" & vbCrLf)>
    <InlineData(GetType(frmSLServer), "btnFolders", "\Application\Download" & vbCrLf)>
    <InlineData(GetType(frmSLClient), "BtnSLLogon", "*** Test Connection to SL")>
    Public Sub StepLogsItsInstructionsAndClearLogEmptiesThem(ByVal pobjForm As Type, ByVal pstrButton As String, ByVal pstrExpected As String)
        ' Creates the folder structure first so steps that list or use folders find them.
        objSLRegistry.CheckFolderStructure()
        Using frm As Form = CType(Activator.CreateInstance(pobjForm), Form)
            frm.Show()
            Dim rtbLog As RichTextBox = AllControls(frm).OfType(Of RichTextBox).Single
            Button(frm, pstrButton).PerformClick()
            Assert.Contains(pstrExpected.Replace(vbCrLf, vbNewLine), rtbLog.Text)
            Button(frm, "btnClearLog").PerformClick()
            Assert.Equal("", rtbLog.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ConnectShowsTheSettingsAndOpensRegistrySettingsOnYes()
        Using frmClient = Shown(Of frmSLClient)()
            frmClient.btnSettings.PerformClick()
            Assert.Contains("DB Server:        " & vbTab & objSLRegistry.strDBServer, frmClient.rtbLog.Text)
            Assert.Contains("Install Type:       " & vbTab & objSLRegistry.strInstallType, frmClient.rtbLog.Text)
        End Using
        Using frm = Shown(Of frmSLServer)()
            Answer(Sub() frm.btnSettings.PerformClick(), "No")
            Assert.Contains("Database:         " & vbTab & objSLRegistry.strDatabase, frm.rtbLog.Text)
            Assert.EndsWith("Settings not changed." & vbCrLf, frm.rtbLog.Text)
            ' Answering Yes goes on to open the registry settings dialog, which Cancel closes.
            ' lstDialogs(1) is that second dialog, after the confirmation prompt.
            Dim lstDialogs = Answer(Sub() frm.btnSettings.PerformClick(), "Yes", "Cancel")
            Assert.Equal("SupplyLogic - Registry Settings", lstDialogs(1).Text)
        End Using
    End Sub

    <Theory>
    <InlineData(GetType(frmSLClient))>
    <InlineData(GetType(frmSLServer))>
    Public Sub UpdateSoftwareOpensTheUpdateDialogAndExitCloses(ByVal pobjForm As Type)
        Using frm As Form = CType(Activator.CreateInstance(pobjForm), Form)
            frm.Show()
            Dim lstDialogs = Answer(Sub() Button(frm, "btnUpdate").PerformClick(), "Exit")
            Assert.Equal("SupplyLogic - Software Update", lstDialogs.Single.Text)
            Button(frm, "btnExit").PerformClick()
            ' Pressing btnExit must close the form, so it is already disposed before the Using
            ' block ends.
            Assert.True(frm.IsDisposed)
        End Using
    End Sub

    <Theory>
    <InlineData(GetType(frmSLClient), "WelvaZo")>
    <InlineData(GetType(frmSLServer), "SupplyLogic")>
    Public Sub CreateDesktopIconsWritesBothShortcuts(ByVal pobjForm As Type, ByVal pstrApp As String)
        Dim strDesktop As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        ' Makes sure the desktop folder exists, because Save writes with File.WriteAllText, which
        ' does not create missing folders.
        Directory.CreateDirectory(strDesktop)
        Using frm As Form = CType(Activator.CreateInstance(pobjForm), Form)
            frm.Show()
            Button(frm, "btnIcons").PerformClick()
            Dim strLog As String = AllControls(frm).OfType(Of RichTextBox).Single.Text
            For Each strName As String In {pstrApp, "POS2"}
                Assert.Contains("Creating shortcut for " & strName & vbNewLine & "...created.", strLog)
                Dim strLink As String = File.ReadAllText(Path.Combine(strDesktop, strName & ".lnk"))
                Assert.Contains("TargetPath=" & objSLRegistry.strSLApplicationPath & "\" & strName & ".exe", strLink)
                ' The WorkingDirectory value is matched up to vbCrLf, so it must be exactly the
                ' application path with nothing appended.
                Assert.Contains("WorkingDirectory=" & objSLRegistry.strSLApplicationPath & vbCrLf, strLink)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub CreateShortcutExpandsTheTargetAndReportsAFailedSave()
        Dim strDesktop As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        Directory.CreateDirectory(strDesktop)
        ' The target folder is passed unexpanded. The later checks show that CreateShortcut
        ' expands %HOME% in TargetPath but keeps it as given in IconLocation.
        Assert.EndsWith("...created." & vbNewLine, objSLRegistry.CreateShortcut("%HOME%\Apps", "Tool"))
        Dim strLink As String = File.ReadAllText(Path.Combine(strDesktop, "Tool.lnk"))
        Assert.Contains("TargetPath=" & Environment.GetEnvironmentVariable("HOME") & "\Apps\Tool.exe", strLink)
        Assert.Contains("IconLocation=%HOME%\Apps\Tool.exe", strLink)
        ' A name inside a folder that does not exist makes Save fail. CreateShortcut is expected
        ' to catch that and return a line starting with "***" instead of throwing.
        Assert.Contains(vbNewLine & "***", objSLRegistry.CreateShortcut("%HOME%\Apps", "NoSuchFolder\Tool"))
    End Sub
End Class

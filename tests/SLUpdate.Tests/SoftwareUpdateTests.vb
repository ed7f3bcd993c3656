''' <summary>
''' Checks frmSLUpdate against a download site that holds an update list and zip files. The list is
''' compared with the last installed number from objSLRegistry, and an install unzips each newer
''' update into the application folder and records its number. UseSite points the setting at a test
''' site, and each test resets it at the end.
''' </summary>
Public Class SoftwareUpdateTests
    <Fact>
    Public Sub CheckListsOnlyTheUpdatesNewerThanTheLastInstalled()
        UseSite()
        ' With 2651 installed, only 2652 counts as newer.
        objSLRegistry.SetLastUpdateInstalledCU(2651)
        Using frm = Shown(Of frmSLUpdate)()
            Assert.Contains("Last Update Installed: 2651", frm.rtbLog.Text)
            frm.btnCheckUpdates.PerformClick()
            Assert.Contains("Update available: 2652 (SLUpdate-2652.zip)", frm.rtbLog.Text)
            Assert.DoesNotContain("2651 (", frm.rtbLog.Text)
            objSLRegistry.SetLastUpdateInstalledCU(2652)
            frm.btnCheckUpdates.PerformClick()
            Assert.EndsWith("The software is up to date." & vbCrLf, frm.rtbLog.Text)

            ' Nothing serves on port 1 of the loopback address, so the check fails and logs
            ' strError after three stars.
            UseSite("http://127.0.0.1:1/software/")
            frm.btnCheckUpdates.PerformClick()
            Assert.EndsWith("*** " & modSLUpdate.strError & vbCrLf, frm.rtbLog.Text)
        End Using
        UseSite()
    End Sub

    <Fact>
    Public Sub InstallUnzipsEachUpdateInOrderAndRecordsTheLast()
        UseSite()
        objSLRegistry.SetLastUpdateInstalledCU(2650)
        ' Only update 2652's zip holds this file, so deleting it first proves that the unzip ran.
        File.Delete(Path.Combine(objSLRegistry.strSLApplicationPath, "Update2652.txt"))
        Using frm = Shown(Of frmSLUpdate)()
            frm.btnInstallUpdates.PerformClick()
            ' Update 2651 finishes before 2652 starts.
            Assert.Contains("...update 2651 installed." & vbCrLf & "Installing update 2652", frm.rtbLog.Text)
            Assert.Contains("...update 2652 installed.", frm.rtbLog.Text)
        End Using
        Assert.Equal("Update 2652" & vbLf, File.ReadAllText(Path.Combine(objSLRegistry.strSLApplicationPath, "Update2652.txt")))
        Assert.Equal(2652, objSLRegistry.intLastUpdate)
        ' A new clsSLRegistry reads the stored number back as a string.
        Assert.Equal("2652", New clsSLRegistry().GetLastUpdateInstalledCU())
        Using frm = Shown(Of frmSLUpdate)()
            Assert.Contains("Last Update Installed: 2652", frm.rtbLog.Text)
        End Using
    End Sub

    <Fact>
    Public Sub AFailedDownloadEndsTheRunAndKeepsTheLastThatSucceeded()
        Dim strSite As String = Path.Combine(Path.GetTempPath, Path.GetRandomFileName)
        Directory.CreateDirectory(strSite)
        ' The zip for 2653 is absent while the one for 2652 exists, so 2652 is installed first and
        ' then the download of 2653 fails.
        File.WriteAllText(Path.Combine(strSite, "SLUpdate.ini"), "[Updates]" & vbLf & "2653=Missing.zip" & vbLf & "2652=SLUpdate-2652.zip" & vbLf)
        Using objZip = ZipFile.Open(Path.Combine(strSite, "SLUpdate-2652.zip"), ZipArchiveMode.Create)
            objZip.CreateEntry("Update2652.txt")
        End Using
        ' A file URI ending in a slash serves the folder as the site.
        UseSite(New Uri(strSite & "/").AbsoluteUri)
        objSLRegistry.SetLastUpdateInstalledCU(2651)
        Using frm = Shown(Of frmSLUpdate)()
            frm.btnInstallUpdates.PerformClick()
            Assert.Contains("...update 2652 installed.", frm.rtbLog.Text)
            Assert.EndsWith("*** " & modSLUpdate.strError & vbCrLf, frm.rtbLog.Text)
        End Using
        ' The failed 2653 leaves the recorded number at 2652.
        Assert.Equal(2652, objSLRegistry.intLastUpdate)
        UseSite()
    End Sub
End Class

''' <summary>
''' Drives the main form frmSLMain through Shown and clicks its buttons and menu items as a user
''' would, then checks the title, the log box and the dialogs that open. Menu items are found by
''' reflection, and their dialogs are answered through Answer. The last test uses the shared
''' objSLRegistry to check that the program's folders are created.
''' </summary>
Public Class MainWindowTests
    <Fact>
    Public Sub StartShowsVersionTitleAndOverview()
        Using frm = Shown(Of frmSLMain)()
            ' The title carries the assembly's version string.
            Assert.Equal("SupplyLogic - Update v." & GetType(frmSLMain).Assembly.GetName.Version.ToString, frm.Text)
            Assert.Contains("Support@helpdesk.example", frm.rtbLog.Text)
            Assert.Contains("555.010.0199", frm.rtbLog.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ClearLogEmptiesAndOverviewAndSettingsShowItOnce()
        Using frm = Shown(Of frmSLMain)()
            Dim strOverview As String = frm.rtbLog.Text
            ' Clear log empties rtbLog, and Overview and Settings each write the same text again
            ' rather than adding to it.
            frm.btnClearLog.PerformClick()
            Assert.Equal("", frm.rtbLog.Text)
            frm.btnOverview.PerformClick()
            Assert.Equal(strOverview, frm.rtbLog.Text)
            frm.SettingsToolStripMenuItem.PerformClick()
            Assert.Equal(strOverview, frm.rtbLog.Text)
        End Using
    End Sub

    <Theory>
    <InlineData("ClientToolStripMenuItem", "WelvaZo - Client Installation")>
    <InlineData("ServerToolStripMenuItem", "SupplyLogic - Server")>
    <InlineData("SoftwareToolStripMenuItem", "SupplyLogic - Software Update")>
    Public Sub MenuOpensDialogWithItsIcon(ByVal pstrMenuItem As String, ByVal pstrTitle As String)
        Using frm = Shown(Of frmSLMain)()
            ' The menu items are non-public instance properties, so reflection finds them by name.
            Dim objItem = CType(frm.GetType.GetProperty(pstrMenuItem, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(frm), ToolStripMenuItem)
            ' The dialog is answered by clicking its Exit button, and the one window handled is
            ' returned.
            Dim lstDialogs = Answer(Sub() objItem.PerformClick(), "Exit")
            Assert.Equal(pstrTitle, lstDialogs.Single.Text)
            Assert.Equal(16, lstDialogs.Single.Icon.Width)
            Assert.DoesNotContain("Exception", frm.rtbLog.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ExitClosesTheWindow()
        Dim frm = Shown(Of frmSLMain)()
        frm.BtnExit.PerformClick()
        ' Exit disposes the form, not just hides it.
        Assert.True(frm.IsDisposed)
    End Sub

    <Fact>
    Public Sub FolderStructureMakesTheFoldersOfObjSLRegistryAndThenListsThem()
        objSLRegistry.CheckFolderStructure()
        Assert.True(Directory.Exists(objSLRegistry.strSLAppTempPath))
        Assert.True(Directory.Exists(objSLRegistry.strSLImageGraphicsPath))
        Dim strSecond As String = objSLRegistry.CheckFolderStructure()
        Assert.Contains(objSLRegistry.strSLAppTempPath & vbNewLine, strSecond)
        ' A second call lists each folder on its own line, and 16 lines are expected.
        Assert.Equal(16, strSecond.Split({vbNewLine}, StringSplitOptions.RemoveEmptyEntries).Length)
    End Sub
End Class

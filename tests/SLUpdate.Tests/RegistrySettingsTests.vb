''' <summary>
''' Checks the registry settings form frmSLRegistry and the shared objSLRegistry. Save fills in the
''' form and clicks OK; the tests then read the values back from objSLRegistry and from a new
''' clsSLRegistry, which loads them afresh. Values go to both the local machine key, in its 32-bit
''' view, and the current user key, and the form's checks compare the two.
''' </summary>
Public Class RegistrySettingsTests
    Private Shared ReadOnly mstrAdminSubKey As String = "SOFTWARE\Wow6432Node\SELTAVO"

    ''' <summary>
    ''' The form is returned still open if OK failed, so its error label can be read; on success OK
    ''' has disposed it.
    ''' </summary>
    Private Shared Function Save(ByVal pstrDBServer As String, ByVal pstrDatabase As String, Optional ByVal pstrInstallPath As String = Nothing) As frmSLRegistry
        Dim frm = Shown(Of frmSLRegistry)()
        frm.txtDBServer.Text = pstrDBServer
        frm.txtDatabase.Text = pstrDatabase
        If pstrInstallPath IsNot Nothing Then frm.txtInstallPath.Text = pstrInstallPath
        frm.btnOK.PerformClick()
        Return frm
    End Function

    <Fact>
    Public Sub OkWritesTheLMAndCUValuesAndTheProgramReadsThemBack()
        ' A database server on this machine marks the install as Server.
        Dim strDBServer As String = Environment.MachineName & "\SL17"
        Dim frm = Save(strDBServer, "Books")
        Assert.True(frm.IsDisposed)
        Assert.Equal(strDBServer, objSLRegistry.strDBServer)
        Assert.Equal("Books", objSLRegistry.strDatabase)
        Assert.Equal(Environment.MachineName, objSLRegistry.strServerName)
        Assert.True(objSLRegistry.blnIsServer)
        Assert.Equal("Server", objSLRegistry.strInstallType)
        Assert.Equal(strDBServer, objSLRegistry.GetDBServerNameCU())
        Dim objNewStart As New clsSLRegistry
        Assert.Equal(strDBServer, objNewStart.strDBServer)
        Assert.Equal("Books", objNewStart.strDatabase)

        ' A server on another host marks the install as Client.
        frm = Save("OTHERHOST\SL17", "Books")
        Assert.Equal("Client", objSLRegistry.strInstallType)
    End Sub

    <Fact>
    Public Sub OkWithTheKeysMissingShowsTheSettersErrorAndWritesNothing()
        Dim objLM As RegistryKey = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, RegistryView.Registry32)
        Save("BEFORE\SL17", "Books")
        ' Deleting the machine key makes the first setter fail, so OK stays on the form and the
        ' user value keeps BEFORE.
        objLM.DeleteSubKeyTree(mstrAdminSubKey)
        Try
            Using frm = Save("AFTER\SL17", "Other")
                Assert.False(frm.IsDisposed)
                Assert.Contains("ERROR:SetInstallPathLM", frm.lblError.Text)
            End Using
            Assert.Equal("BEFORE\SL17", objSLRegistry.GetDBServerNameCU())
        Finally
            ' Recreates the key so later tests can write to it again.
            objLM.CreateSubKey(mstrAdminSubKey).Close()
        End Try
    End Sub

    <Theory>
    <InlineData("c:\Program Files (x86)\SupplyLogic", False)>
    <InlineData("c:\Program Files\SupplyLogic", True)>
    <InlineData("c:\Program Files (X86)\SupplyLogic", True)>
    Public Sub ChecksShowAnInstallPathWithoutX86OnA64BitOS(ByVal pstrInstallPath As String, ByVal pblnReported As Boolean)
        Save(objSLRegistry.strDBServer, objSLRegistry.strDatabase, pstrInstallPath)
        ' Only a lower-case "(x86)" passes: the capital X is reported just like a missing one, so
        ' the check is case-sensitive.
        Assert.Equal(pblnReported, objSLRegistry.CheckInstallPathValidity.Contains("Install path is not 64-bit format"))
        Using frm = Shown(Of frmSLRegistry)()
            Assert.Equal(pstrInstallPath, frm.txtInstallPath.Text)
            Assert.Equal(pblnReported, frm.rtbChecks.Text.Contains("Install Path LM Setting is not correct"))
            Assert.DoesNotContain("Settings don't match", frm.rtbChecks.Text)
        End Using
        ' Changing only the user value makes it differ from the machine value.
        objSLRegistry.SetInstallPathCU("d:\Elsewhere (x86)")
        Using frm = Shown(Of frmSLRegistry)()
            Assert.Contains("Install Path Settings don't match", frm.rtbChecks.Text)
            ' Cancel leaves the differing user value in place.
            frm.btnCancel.PerformClick()
        End Using
        Assert.Equal("d:\Elsewhere (x86)", objSLRegistry.GetInstallPathCU())
    End Sub
End Class

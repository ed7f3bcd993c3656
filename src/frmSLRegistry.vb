''' <summary>
''' Shows the registry settings the program reads through objSLRegistry, with the text of its
''' validity checks, and writes the values as typed when OK is clicked.
''' </summary>
Public Class frmSLRegistry
    ''' <summary>
    ''' Holds the message of the last failed save; it is also shown in lblError.
    ''' </summary>
    Private mstrError As String = ""

    Private Sub frmSLRegistry_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        RefreshUI()
    End Sub

    Private Sub RefreshUI()
        Try
            txtInstallPath.Text = objSLRegistry.strInstallPath
            txtDBServer.Text = objSLRegistry.strDBServer
            txtLMServer.Text = objSLRegistry.strLMServer
            txtDatabase.Text = objSLRegistry.strDatabase
            txtDailyPostMinutes.Text = objSLRegistry.intDailyPostMinutes
            txtDailyPostStart.Text = objSLRegistry.intDailyPostStart
            txtDailyPostStop.Text = objSLRegistry.intDailyPostStop
            txtLastUpdate.Text = objSLRegistry.intLastUpdate
            txt64BitOS.Text = objSLRegistry.bln64bitOS
            txtDeviceName.Text = objSLRegistry.strDeviceName

            ' CheckRegistryValidity appends its findings to strLog, so only the part added now is
            ' shown.
            Dim intLogStart As Integer = objSLRegistry.strLog.Length
            objSLRegistry.CheckRegistryValidity()
            rtbChecks.Text = objSLRegistry.CheckAdminValidity & objSLRegistry.CheckInstallPathValidity & objSLRegistry.strLog.Substring(intLogStart)

        Catch ex As Exception
            mstrError = ex.Message
            lblError.Text = mstrError
        End Try
    End Sub

    ''' <summary>
    ''' A 64-bit OS keeps the settings in the LM keys and their VirtualStore copy (CU), which
    ''' CheckRegistryValidity compares; a 32-bit OS keeps them in the 32 keys. The first setter
    ''' that fails stops the save, and its strError is shown.
    ''' </summary>
    Private Function SaveSettings() As Boolean
        If objSLRegistry.bln64bitOS Then
            Return objSLRegistry.SetInstallPathLM(txtInstallPath.Text) AndAlso objSLRegistry.SetInstallPathCU(txtInstallPath.Text) AndAlso
                objSLRegistry.SetDBServerNameLM(txtDBServer.Text) AndAlso objSLRegistry.SetDBServerNameCU(txtDBServer.Text) AndAlso
                objSLRegistry.SetLMServerNameLM(txtLMServer.Text) AndAlso objSLRegistry.SetLMServerNameCU(txtLMServer.Text) AndAlso
                objSLRegistry.SetDatabaseNameLM(txtDatabase.Text) AndAlso objSLRegistry.SetDatabaseNameCU(txtDatabase.Text) AndAlso
                objSLRegistry.SetDailyPostMinutesLM(txtDailyPostMinutes.Text) AndAlso objSLRegistry.SetDailyPostStartLM(txtDailyPostStart.Text) AndAlso
                objSLRegistry.SetDailyPostStopLM(txtDailyPostStop.Text) AndAlso objSLRegistry.SetLastUpdateInstalledCU(txtLastUpdate.Text)
        Else
            Return objSLRegistry.SetInstallPath32(txtInstallPath.Text) AndAlso objSLRegistry.SetDBServerName32(txtDBServer.Text) AndAlso
                objSLRegistry.SetLMServerName32(txtLMServer.Text) AndAlso objSLRegistry.SetDatabaseName32(txtDatabase.Text) AndAlso
                objSLRegistry.SetDailyPostMinutes32(txtDailyPostMinutes.Text) AndAlso objSLRegistry.SetDailyPostStart32(txtDailyPostStart.Text) AndAlso
                objSLRegistry.SetDailyPostStop32(txtDailyPostStop.Text) AndAlso objSLRegistry.SetLastUpdateInstalledCU(txtLastUpdate.Text)
        End If
    End Function

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Try
            lblError.Text = ""
            If SaveSettings() Then
                Me.DialogResult = DialogResult.OK
                Me.Close()
            Else
                ' The dialog stays open so the values can be corrected.
                mstrError = objSLRegistry.strError
                lblError.Text = mstrError
            End If

        Catch ex As Exception
            mstrError = ex.Message
            lblError.Text = mstrError
        End Try
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Try
            Me.DialogResult = DialogResult.Cancel
            Me.Close()

        Catch ex As Exception
            mstrError = ex.Message
            lblError.Text = mstrError
        End Try
    End Sub

End Class

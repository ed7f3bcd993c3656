''' <summary>
''' Software update dialog. SLUpdate.ini on the download site lists the updates, one
''' "number=zip file" line each under "[Updates]"; those newer than the last update installed are
''' downloaded, unzipped into the application folder and recorded in number order.
''' </summary>
Public Class frmSLUpdate
    ''' <summary>
    ''' Holds the message of the last exception caught by a button handler; it is also written to
    ''' the log.
    ''' </summary>
    Private mstrError As String = ""

    Private Sub btnClearLog_Click(sender As Object, e As EventArgs) Handles btnClearLog.Click
        ClearLog()
    End Sub

    Private Sub ClearLog()
        Try
            Me.rtbLog.Text = ""

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub AddToLog(pstrMessage As String, Optional pblnClearLog As Boolean = False)
        Try
            If pblnClearLog = True Then
                Me.rtbLog.Text = ""

            End If
            Me.rtbLog.Text += pstrMessage + vbCrLf

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub frmSLUpdate_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            AddToLog("***", True)
            AddToLog("*** Software Update", False)
            AddToLog("***", False)
            AddToLog("Last Update Installed: " & objSLRegistry.intLastUpdate, False)

        Catch ex As Exception
            mstrError = ex.Message
            AddToLog(mstrError)
        End Try
    End Sub

    ''' <summary>
    ''' Downloads SLUpdate.ini into the update folder and returns the updates it lists that are
    ''' newer than the last one installed, by number. A failed download throws its message.
    ''' </summary>
    Private Function GetNewUpdates() As SortedList(Of Integer, String)
        Dim strIniFile As String = objSLRegistry.strSLAppUpdatePath + "\" + objSLRegistry.strSLUpdateINIFilename
        If Not DownloadFile(My.Settings.strDownloadSite & objSLRegistry.strSLUpdateINIFilename, strIniFile) Then Throw New Exception(modSLUpdate.strError)

        Dim lstUpdates As New SortedList(Of Integer, String)
        For Each strLine As String In File.ReadAllLines(strIniFile)
            Dim intPos As Integer = strLine.IndexOf("=")
            If intPos > 0 AndAlso IsNumeric(strLine.Substring(0, intPos)) Then
                Dim intUpdate As Integer = CInt(strLine.Substring(0, intPos))
                If intUpdate > objSLRegistry.intLastUpdate Then lstUpdates(intUpdate) = strLine.Substring(intPos + 1).Trim
            End If
        Next
        Return lstUpdates
    End Function

    Private Sub btnCheckUpdates_Click(sender As Object, e As EventArgs) Handles btnCheckUpdates.Click
        Try
            AddToLog("***", True)
            AddToLog("*** Check for Updates", False)
            AddToLog("***", False)
            AddToLog("1. Click the 'Check for Updates' button. ", False)
            AddToLog("2. Verify the updates newer than the last one installed are listed. ", False)
            AddToLog("***", False)
            AddToLog("Last Update Installed: " & objSLRegistry.intLastUpdate, False)

            Dim lstUpdates As SortedList(Of Integer, String) = GetNewUpdates()
            If lstUpdates.Count = 0 Then
                AddToLog("The software is up to date.")
            Else
                For Each objUpdate As KeyValuePair(Of Integer, String) In lstUpdates
                    AddToLog("Update available: " & objUpdate.Key & " (" & objUpdate.Value & ")")
                Next
            End If

        Catch ex As Exception
            mstrError = ex.Message
            AddToLog("*** " & mstrError)
        End Try
    End Sub

    ''' <summary>
    ''' Installs the new updates in number order. The first failure is logged and ends the run, so
    ''' the last update installed stays the last one that succeeded.
    ''' </summary>
    Private Sub btnInstallUpdates_Click(sender As Object, e As EventArgs) Handles btnInstallUpdates.Click
        Try
            AddToLog("***", True)
            AddToLog("*** Install Updates", False)
            AddToLog("***", False)
            AddToLog("1. Click the 'Install Updates' button. ", False)
            AddToLog("2. Verify each update is downloaded, unzipped and installed. ", False)
            AddToLog("***", False)

            Dim lstUpdates As SortedList(Of Integer, String) = GetNewUpdates()
            If lstUpdates.Count = 0 Then
                AddToLog("The software is up to date.")
            ElseIf Directory.Exists(objSLRegistry.strSLApplicationPath) = False Then
                Directory.CreateDirectory(objSLRegistry.strSLApplicationPath)
            End If

            For Each objUpdate As KeyValuePair(Of Integer, String) In lstUpdates
                AddToLog("Installing update " & objUpdate.Key & " (" & objUpdate.Value & ")")

                Dim strZipFile As String = objSLRegistry.strSLAppDownloadPath + "\" + objUpdate.Value
                If Not DownloadFile(My.Settings.strDownloadSite & objUpdate.Value, strZipFile) Then Throw New Exception(modSLUpdate.strError)
                AddToLog("...update downloaded: " & strZipFile)

                ' UnZip reports each failed entry with "***" in its text.
                Dim strResult As String = objSLRegistry.UnZip(strZipFile, objSLRegistry.strSLApplicationPath)
                AddToLog(strResult)
                If strResult.Contains("***") Then Exit Sub

                If Not objSLRegistry.SetLastUpdateInstalledCU(objUpdate.Key) Then Throw New Exception(objSLRegistry.strError)
                AddToLog("...update " & objUpdate.Key & " installed.")
            Next

        Catch ex As Exception
            mstrError = ex.Message
            AddToLog("*** " & mstrError)
        End Try
    End Sub

    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        Try
            Me.Close()

        Catch ex As Exception
            mstrError = ex.Message
            AddToLog(mstrError)
        End Try
    End Sub

End Class

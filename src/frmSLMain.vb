''' <summary>
''' Main window of an update tool that keeps a running text log in a rich text box and opens child
''' forms from its menu. On load it sets the window caption from the assembly version, shows the
''' menu strip, and then writes a help banner to the log. The overview button and the settings menu
''' item rewrite that same banner. Each child form is created fresh, shown modally, and closed once
''' it returns. Errors go either into the log through AddToLog or to a message box, and the last
''' error message is kept in mstrError.
''' </summary>
Public Class frmSLMain
    Dim mstrError As String = ""


    Private Sub BtnClearLog_Click(sender As Object, e As EventArgs) Handles btnClearLog.Click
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
    ''' Appends one message and a CRLF to the log. When pblnClearLog is True the log is emptied
    ''' first, so AddToLog("***", True) leaves exactly "***" plus a line break. Each call reassigns
    ''' the whole Text string instead of appending in place.
    ''' </summary>
    Private Sub AddToLog(ByVal pstrMessage As String, Optional ByVal pblnClearLog As Boolean = False)
        Try
            If pblnClearLog Then
                rtbLog.Text = ""
            End If

            rtbLog.Text += pstrMessage & vbCrLf
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The caption and menu are set up before the banner is written, so the log opens showing the
    ''' overview text.
    ''' </summary>
    Private Sub FrmSLMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            InitAdminSettings()
            Overview()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub InitAdminSettings()
        Try

            ' The caption shows the assembly version in its full four-part form, for example
            ' 1.2.0.0.
            Me.Text = "SupplyLogic - Update v." & My.Application.Info.Version.ToString

            MenuStrip1.Show()

        Catch ex As Exception
            mstrError = ex.Message
            AddToLog(mstrError)
        End Try

    End Sub

    Private Sub BtnOverview_Click(sender As Object, e As EventArgs) Handles btnOverview.Click
        Overview()
    End Sub

    ''' <summary>
    ''' The first AddToLog call clears the log, so each call replaces the log contents with the
    ''' header, spacer lines and support text instead of adding a second copy.
    ''' </summary>
    Private Sub Overview()

        Try
            AddToLog("***", True)
            AddToLog("*** OVERVIEW")
            AddToLog("***")
            AddToLog(" ")
            AddToLog(" ")
            AddToLog("*** Email 'Support@helpdesk.example' if you need help with this update or install. Include details about which step you are on and the error you are getting.")
            AddToLog(" ")
            AddToLog("*** For emergency assistance dial 555.010.0199 x100 (available Mon-Fri, 9-5 Central Standard Time).  ")
            AddToLog("*** NOTE: calling outside these hours is not supported and could result in extra charges billed to your next invoice.")


        Catch ex As Exception
            ' Errors here go to a message box rather than the log, because the log is what this
            ' routine is writing.
            mstrError = ex.Message
            MsgBox(mstrError)
        End Try

    End Sub

    Private Sub SettingsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SettingsToolStripMenuItem.Click

        Overview()

    End Sub

    Private Sub RegistrySettingsToolStripMenuItem_Click(sender As Object, e As EventArgs)
        Try
            Dim oRegistry As frmSLRegistry
            oRegistry = New frmSLRegistry()
            oRegistry.ShowDialog()
            oRegistry.Close()
        Catch ex As Exception
            mstrError = ex.Message
            AddToLog(mstrError)
        End Try
    End Sub

    ''' <summary>
    ''' New instance per click, shown modally, then closed; any exception ends up as a line in the
    ''' log.
    ''' </summary>
    Private Sub ClientToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ClientToolStripMenuItem.Click

        Try
            Dim oClient As frmSLClient
            oClient = New frmSLClient()
            oClient.ShowDialog()
            oClient.Close()
        Catch ex As Exception
            mstrError = ex.Message
            AddToLog(mstrError)
        End Try

    End Sub

    Private Sub ServerToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ServerToolStripMenuItem.Click

        Try
            Dim oServer As frmSLServer
            oServer = New frmSLServer()
            oServer.ShowDialog()
            oServer.Close()
        Catch ex As Exception
            mstrError = ex.Message
            AddToLog(mstrError)
        End Try

    End Sub

    Private Sub SoftwareToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SoftwareToolStripMenuItem.Click

        Try
            Dim oUpdate As frmSLUpdate
            oUpdate = New frmSLUpdate()
            oUpdate.ShowDialog()
            oUpdate.Close()
        Catch ex As Exception
            mstrError = ex.Message
            AddToLog(mstrError)
        End Try


    End Sub

    Private Sub BtnExit_Click(sender As Object, e As EventArgs) Handles BtnExit.Click
        Me.Close()
    End Sub
End Class

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the tests share: the download site on 127.0.0.1 that tests/run.sh starts, and a way to
''' answer the prompts and dialogs a button opens, as a user would.
''' </summary>
Public Module modTestSupport
    ''' <summary>
    ''' Points the program's download-site setting at the site tests/run.sh serves, or at another.
    ''' </summary>
    Public Sub UseSite(Optional ByVal pstrSite As String = Nothing)
        SLUpdate.My.MySettings.Default("strDownloadSite") = If(pstrSite, Environment.GetEnvironmentVariable("SL_DOWNLOAD_SITE"))
    End Sub

    ''' <summary>
    ''' Runs pobjAction and answers each modal window it opens with the next answer: the text of
    ''' the button to click, or "" to close the window. Returns the windows, in order.
    ''' </summary>
    Public Function Answer(ByVal pobjAction As Action, ParamArray pstrAnswers() As String) As List(Of Form)
        Dim lstHandled As New List(Of Form)
        Dim objTimer As New Timer With {.Interval = 200}
        AddHandler objTimer.Tick,
            Sub()
                Dim frmModal As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Modal AndAlso f.Visible AndAlso Not lstHandled.Contains(f))
                If frmModal Is Nothing Then Exit Sub
                lstHandled.Add(frmModal)
                Dim strAnswer As String = If(lstHandled.Count <= pstrAnswers.Length, pstrAnswers(lstHandled.Count - 1), "")
                Dim btnAnswer = AllControls(frmModal).OfType(Of Button).FirstOrDefault(Function(b) b.Text.Replace("&", "") = strAnswer)
                If btnAnswer IsNot Nothing Then btnAnswer.PerformClick() Else frmModal.Close()
            End Sub
        objTimer.Start()
        Try
            pobjAction()
        Finally
            objTimer.Stop()
        End Try
        Return lstHandled
    End Function

    Public Function AllControls(ByVal pobjParent As Control) As IEnumerable(Of Control)
        Return pobjParent.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    ''' <summary>
    ''' The message of a message box (Mono's message box keeps it in a field of its own).
    ''' </summary>
    Public Function MessageOf(ByVal pfrmBox As Form) As String
        Return CStr(pfrmBox.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(pfrmBox))
    End Function

    ''' <summary>
    ''' Shows a form as the program does, so that its Load runs and its buttons can be clicked.
    ''' </summary>
    Public Function Shown(Of T As {Form, New})() As T
        Dim frm As New T
        frm.Show()
        Application.DoEvents()
        Return frm
    End Function
End Module

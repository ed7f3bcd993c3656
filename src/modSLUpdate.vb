''' <summary>
''' Globals shared by the forms and classes: the program's one registry settings object, the
''' workbook path used by clsSLExcel, and the download helper with its last error message.
''' </summary>
Public Module modSLUpdate
    ''' <summary>
    ''' Read once, on first use, from the registry settings of this machine.
    ''' </summary>
    Public objSLRegistry As New clsSLRegistry

    ''' <summary>
    ''' The workbook path that clsSLExcel copies, opens and saves; set by clsSLExcel.strPathFile.
    ''' </summary>
    Public gstrPathFile As String = ""

    ''' <summary>
    ''' The message of the last failed DownloadFile.
    ''' </summary>
    Public strError As String = ""

    ''' <summary>
    ''' Downloads pstrURL to pstrFilePath, replacing a file that is there. Returns False with the
    ''' message in strError when the download fails.
    ''' </summary>
    Public Function DownloadFile(ByVal pstrURL As String, ByVal pstrFilePath As String) As Boolean
        Try
            Using objClient As New System.Net.WebClient
                objClient.DownloadFile(pstrURL, pstrFilePath)
            End Using
            Return True
        Catch ex As Exception
            strError = ex.Message
            Return False
        End Try
    End Function
End Module

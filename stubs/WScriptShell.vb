' STAND-IN: Windows Script Host's WScript.Shell, which can't be had here (there is no COM).
' CreateObject("WScript.Shell") makes this class through its ProgId. It holds only what
' clsSLRegistry.CreateShortcut calls: SpecialFolders, CreateShortcut, ExpandEnvironmentStrings and
' the shortcut's TargetPath, WorkingDirectory, WindowStyle, IconLocation and Save. A saved
' shortcut is a plain text file holding those four values, one "Name=value" line each.

<System.Runtime.InteropServices.ProgId("WScript.Shell")>
Public Class WshShell

    ''' <summary>
    ''' The folder of this user that the name gives, e.g. "Desktop".
    ''' </summary>
    Public Function SpecialFolders(ByVal pstrName As String) As String
        Return Environment.GetFolderPath(CType([Enum].Parse(GetType(Environment.SpecialFolder), pstrName, True), Environment.SpecialFolder))
    End Function

    ''' <summary>
    ''' Replaces each %NAME% with the value of that environment variable.
    ''' </summary>
    Public Function ExpandEnvironmentStrings(ByVal pstrText As String) As String
        Return Environment.ExpandEnvironmentVariables(pstrText)
    End Function

    Public Function CreateShortcut(ByVal pstrPathFile As String) As WshShortcut
        Return New WshShortcut(pstrPathFile)
    End Function
End Class

Public Class WshShortcut
    Private mstrPathFile As String

    Public Property TargetPath As String = ""
    Public Property WorkingDirectory As String = ""
    Public Property WindowStyle As Integer = 1
    Public Property IconLocation As String = ""

    Public Sub New(ByVal pstrPathFile As String)
        mstrPathFile = pstrPathFile
    End Sub

    ''' <summary>
    ''' Writes the shortcut file, replacing one of the same name. A backslash in its path is a
    ''' folder separator, as on Windows.
    ''' </summary>
    Public Sub Save()
        Dim strPathFile As String = mstrPathFile.Replace("\"c, IO.Path.DirectorySeparatorChar)
        IO.File.WriteAllText(strPathFile, "TargetPath=" & TargetPath & vbCrLf &
                             "WorkingDirectory=" & WorkingDirectory & vbCrLf &
                             "WindowStyle=" & WindowStyle & vbCrLf &
                             "IconLocation=" & IconLocation & vbCrLf)
    End Sub
End Class

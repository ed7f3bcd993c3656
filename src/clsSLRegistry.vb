' Reads and writes this application's machine-wide and per-user registry settings: install path,
' database server, lock manager, database name, daily posting window and last installed update.
' The constructor caches these values in private fields, and folder paths, connection strings and
' the server/client role are derived from those cached values on each read. The OS bitness picks
' which machine subkey is read, always through the 32-bit registry view. Each getter falls back to
' a hard-coded default when the subkey or value is missing. The LM setters write and then re-read,
' so the cached field matches what the getter returns; the CU and 32 setters only write. Folder
' checks, unzipping, desktop shortcuts and package downloads each return a text report, while
' registry failures go to strError and, for some methods, the strLog buffer.
Option Explicit On
Imports Microsoft.Win32
Imports System
Imports System.IO
Imports System.Runtime.InteropServices.Marshal
Imports System.Security.Principal
Imports System.IO.Compression
Public Class clsSLRegistry

    Private Enum enumSystemType
        intcServer = 0
        intcClient = 1
    End Enum

    ''' <summary>
    ''' Blank is the starting value of the error text, the log and every cached string setting, so
    ''' an unread setting shows up as an empty string.
    ''' </summary>
    Private Const Blank = ""
    ''' <summary>
    ''' Holds only the most recent failure message. Each failing call overwrites it, and no
    ''' successful call in this class resets it, so an old message can stay after later calls
    ''' succeed.
    ''' </summary>
    Private mstrError As String = Blank
    ''' <summary>
    ''' Accumulates messages across calls. Text is dropped only by ClearLog or by AddToLog with the
    ''' clear flag set.
    ''' </summary>
    Private mstrLog As String = Blank
    Public ReadOnly Property strError
        Get
            strError = mstrError
        End Get
    End Property
    Public ReadOnly Property strLog
        Get
            strLog = mstrLog
        End Get
    End Property

    Private Sub ClearLog()
        Try
            mstrLog = Blank
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Appends one line ended by vbNewLine. With pblnClearLog True, the earlier text is discarded
    ''' first: AddToLog("A") then AddToLog("B", True) leaves just "B" and a newline.
    ''' </summary>
    Private Sub AddToLog(pstrMessage As String, Optional pblnClearLog As Boolean = False)
        Try
            If pblnClearLog Then mstrLog = Blank
            mstrLog &= pstrMessage & vbNewLine
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Built on every read from the cached server and database names, so it reflects any refresh
    ''' made by the LM setters. Both values are wrapped in single quotes here, unlike in
    ''' strSLDatabaseDriver.
    ''' </summary>
    Public ReadOnly Property strDBCnn As String
        Get
            strDBCnn = "server='" & strDBServer & "';uid=seltavo;pwd=<password>;database='" & strDatabase & "' "
        End Get
    End Property

    ''' <summary>
    ''' Set once in the constructor. Calling Is64BitOS again later returns a fresh answer but does
    ''' not update this field.
    ''' </summary>
    Private mbln64BitOS As Boolean = False
    Public ReadOnly Property bln64bitOS As Boolean
        Get
            bln64bitOS = mbln64BitOS
        End Get
    End Property

    Private mbln64BitProcess As Boolean = False
    Public ReadOnly Property bln64BitProcess As Boolean
        Get
            bln64BitProcess = mbln64BitProcess
        End Get
    End Property

    Private mstrDeviceName As String = Blank
    Public ReadOnly Property strDeviceName As String
        Get
            strDeviceName = mstrDeviceName
        End Get
    End Property

    Private mstrInstallPath As String = Blank
    Public ReadOnly Property strInstallPath As String
        Get
            strInstallPath = mstrInstallPath
        End Get
    End Property
    Private mstrDBServer As String = Blank
    Public ReadOnly Property strDBServer As String
        Get
            strDBServer = mstrDBServer
        End Get
    End Property
    Private mstrLMServer As String = Blank
    Public ReadOnly Property strLMServer As String
        Get
            strLMServer = mstrLMServer
        End Get
    End Property
    Private mstrDatabase As String = Blank
    Public ReadOnly Property strDatabase As String
        Get
            strDatabase = mstrDatabase
        End Get
    End Property
    ''' <summary>
    ''' These field defaults (30, 2, 6) differ from the getter fallbacks ("20", "1", "5"). They
    ''' remain only when the constructor stops before reaching the matching assignment, because each
    ''' getter otherwise returns some value.
    ''' </summary>
    Private mintDailyPostMinutes As Short = 30
    Public ReadOnly Property intDailyPostMinutes As Short
        Get
            intDailyPostMinutes = mintDailyPostMinutes
        End Get
    End Property
    Private mintDailyPostStart As Short = 2
    Public ReadOnly Property intDailyPostStart As Short
        Get
            intDailyPostStart = mintDailyPostStart
        End Get
    End Property
    Private mintDailyPostStop As Short = 6
    Public ReadOnly Property intDailyPostStop As Short
        Get
            intDailyPostStop = mintDailyPostStop
        End Get
    End Property

    ''' <summary>
    ''' Replaced in the constructor by GetLastUpdateInstalledCU, whose own fallback is "1000". This
    ''' field default therefore survives only when the constructor stops before that final
    ''' assignment.
    ''' </summary>
    Private mintLastUpdate As Integer = 2650
    Public ReadOnly Property intLastUpdate As Integer
        Get
            intLastUpdate = mintLastUpdate
        End Get
    End Property

    ''' <summary>
    ''' Every path property below is recomputed from strInstallPath on each read. With a blank
    ''' install path the result starts with a bare backslash, such as "\Application", which Windows
    ''' resolves against the root of the current drive.
    ''' </summary>
    Public ReadOnly Property strSLApplicationPath As String
        Get
            strSLApplicationPath = strInstallPath & "\Application"
        End Get
    End Property
    Public ReadOnly Property strSLBackupPath As String
        Get
            strSLBackupPath = strInstallPath & "\Backup"
        End Get
    End Property
    Public ReadOnly Property strSLDatabasePath As String
        Get
            strSLDatabasePath = strInstallPath & "\Database"
        End Get
    End Property
    Public ReadOnly Property strSLImagesPath As String
        Get
            strSLImagesPath = strInstallPath & "\Images"
        End Get
    End Property
    Public ReadOnly Property strSLImageGraphicsPath As String
        Get
            strSLImageGraphicsPath = strSLImagesPath & "\Graphics"
        End Get
    End Property
    ''' <summary>
    ''' Application subfolders build on strSLApplicationPath. For example, install path "D:\App"
    ''' gives "D:\App\Application\Backup", which is a different folder from strSLBackupPath,
    ''' "D:\App\Backup".
    ''' </summary>
    Public ReadOnly Property strSLAppBackupPath As String
        Get
            strSLAppBackupPath = strSLApplicationPath & "\Backup"
        End Get
    End Property
    Public ReadOnly Property strSLAppDownloadPath As String
        Get
            strSLAppDownloadPath = strSLApplicationPath & "\Download"
        End Get
    End Property
    Public ReadOnly Property strSLAppFontsPath As String
        Get
            strSLAppFontsPath = strSLApplicationPath & "\Fonts"
        End Get
    End Property
    Public ReadOnly Property strSLAppTempPath As String
        Get
            strSLAppTempPath = strSLApplicationPath & "\Temp"
        End Get
    End Property
    Public ReadOnly Property strSLAppUpdatePath As String
        Get
            strSLAppUpdatePath = strSLApplicationPath & "\Update"
        End Get
    End Property
    Public ReadOnly Property strSLAppUploadPath As String
        Get
            strSLAppUploadPath = strSLApplicationPath & "\Upload"
        End Get
    End Property
    Public ReadOnly Property strSLAppUserDocPath As String
        Get
            strSLAppUserDocPath = strSLApplicationPath & "\User Doc"
        End Get
    End Property
    Public ReadOnly Property strSLAppInvoicePath As String
        Get
            strSLAppInvoicePath = strSLApplicationPath & "\Invoices"
        End Get
    End Property
    ''' <summary>
    ''' These install-media locations are fixed and do not follow strInstallPath, so they stay the
    ''' same whatever the registry holds.
    ''' </summary>
    Public ReadOnly Property strSLMSAPath As String
        Get
            strSLMSAPath = "C:\MSA"
        End Get
    End Property
    Public ReadOnly Property strSLInstallCDPath As String
        Get
            strSLInstallCDPath = "C:\SLInstallCD"
        End Get
    End Property
    Public ReadOnly Property strSLInstallCDClientPath As String
        Get
            strSLInstallCDClientPath = "C:\SLInstallCD\SLC-Install-2020"
        End Get
    End Property
    Public ReadOnly Property strSLInstallCDServerPath As String
        Get
            strSLInstallCDServerPath = "C:\SLInstallCD\SLS-Install-2020"
        End Get
    End Property

    Public ReadOnly Property strSLInstallCDSQLServerPath As String
        Get
            strSLInstallCDSQLServerPath = "C:\SLInstallCD\SQLServer-2019"
        End Get
    End Property

    ''' <summary>
    ''' Builds an ODBC-style connection string from the cached server and database on each read.
    ''' Unlike strDBCnn, the values are not quoted.
    ''' </summary>
    Public ReadOnly Property strSLDatabaseDriver As String
        Get
            strSLDatabaseDriver = "driver={SQL Server};server=" & strDBServer & ";uid=seltavo;pwd=<password>;database=" & strDatabase
        End Get
    End Property
    ''' <summary>
    ''' Same layout as strSLDatabaseDriver but with a different login, so it changes along with the
    ''' same cached server and database fields.
    ''' </summary>
    Public ReadOnly Property strSLDatabaseDriverSa As String
        Get
            strSLDatabaseDriverSa = "driver={SQL Server};server=" & strDBServer & ";uid=sa;pwd=<sa-password>;database=" & strDatabase
        End Get
    End Property

    ''' <summary>
    ''' The download functions append these names to the download-site setting to form the URL and
    ''' to the install-CD folder to form the local target, so one name serves both ends.
    ''' </summary>
    Public ReadOnly Property strSLUpdateINIFilename As String
        Get
            strSLUpdateINIFilename = "SLUpdate.ini"
        End Get
    End Property
    Public ReadOnly Property strSLClientSoftwareFilename As String
        Get
            strSLClientSoftwareFilename = "SLC-Install-2020.zip"
        End Get
    End Property
    Public ReadOnly Property strSLServerSoftwareFilename As String
        Get
            strSLServerSoftwareFilename = "SLS-Install-2020.zip"
        End Get
    End Property
    Public ReadOnly Property strSQLServer2019Filename As String
        Get
            strSQLServer2019Filename = "SQLServer-2019.zip"
        End Get
    End Property
    Public ReadOnly Property strServerName As String
        Get
            ' Takes the host part before the first backslash of the DB server value. "HOST\INST"
            ' gives "HOST", while "HOST" alone, or a value whose backslash sits at index 0, is
            ' returned whole because the test needs a position above zero.
            Dim intPos As Short = strDBServer.IndexOf("\")
            If intPos > 0 Then strServerName = strDBServer.Substring(0, intPos) Else strServerName = strDBServer
        End Get
    End Property
    Public ReadOnly Property blnIsServer As Boolean
        Get
            ' Compares the machine name with strServerName in upper case. Device "host" with DB
            ' server "HOST\INST" therefore counts as the server, while the getter fallback server
            ' value makes this False unless the machine carries that same name.
            If strDeviceName.ToUpper = strServerName.ToUpper Then blnIsServer = True Else blnIsServer = False
        End Get
    End Property
    Public ReadOnly Property strInstallType As String
        Get
            ' Text form of blnIsServer, recomputed on each read, so it follows a change of DB
            ' server made through the LM setter.
            If blnIsServer Then Return "Server" Else Return "Client"
        End Get
    End Property

    Private mstrSLServerName As String = Blank
    Private mintSystemType As enumSystemType
    Private mstrRegisterFile As String = Blank
    Private mstrUnregisterFile As String = Blank
    Private RegistryKeyLMx64 As RegistryKey = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, RegistryView.Registry64)
    ''' <summary>
    ''' Base key for the 32-bit view of HKEY_LOCAL_MACHINE. Every LM and every 32 getter and setter
    ''' opens its subkey from this key.
    ''' </summary>
    Private RegistryKeyLMx32 As RegistryKey = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, RegistryView.Registry32)
    ''' <summary>
    ''' Machine subkey used by the LM methods on a 64-bit OS. Writing under HKEY_LOCAL_MACHINE
    ''' normally needs an elevated process, which is why CheckAdminValidity warns on a 64-bit OS.
    ''' </summary>
    Private mstrAdminSubKey As String = "SOFTWARE\Wow6432Node\SELTAVO"

    ''' <summary>
    ''' Base key for the 32-bit view of HKEY_CURRENT_USER. The CU methods and the last-update
    ''' methods open their subkeys from this key.
    ''' </summary>
    Private RegistryKeyCUx32 As RegistryKey = RegistryKey.OpenBaseKey(RegistryHive.CurrentUser, RegistryView.Registry32)
    ''' <summary>
    ''' Per-user VirtualStore mirror of the 64-bit machine subkey. Windows registry virtualization
    ''' places machine-key writes from virtualized, unelevated processes here, so
    ''' CheckRegistryValidity compares this copy against the LM copy.
    ''' </summary>
    Private mstrRegularSubKey As String = "SOFTWARE\Classes\VirtualStore\MACHINE\SOFTWARE\Wow6432Node\SELTAVO"
    ''' <summary>
    ''' Machine subkey used by the 32 methods, which the constructor picks on a 32-bit OS.
    ''' </summary>
    Private mstr32BitSubKey As String = "SOFTWARE\SELTAVO"

    ''' <summary>
    ''' This is the location used by the VB SaveSetting and GetSetting functions, with application
    ''' "SELTAVO" and section "SLUpdate".
    ''' </summary>
    Private mstrRegularLastUpdateKey As String = "Software\VB and VBA Program Settings\SELTAVO\SLUpdate"

    Private mstrDot As String = "."
    Private mstrAsterisk As String = "*"

    Public Sub New()
        Try
            ' Bitness and device name are read first because the branch below and blnIsServer
            ' depend on them.
            mbln64BitOS = Is64BitOS()
            mbln64BitProcess = Is64BitProcess()
            mstrDeviceName = GetDeviceName()
            ' The OS bitness, not the process bitness, picks the key. A 64-bit OS reads
            ' SOFTWARE\Wow6432Node\SELTAVO and a 32-bit OS reads SOFTWARE\SELTAVO, both through
            ' the 32-bit registry view, so a 32-bit or 64-bit build of this tool sees the same
            ' values.
            If mbln64BitOS Then
                mstrInstallPath = GetInstallPathLM()
                mstrDBServer = GetDBServerNameLM()
                mstrLMServer = GetLMServerNameLM()
                mstrDatabase = GetDatabaseNameLM()
                ' The daily-post getters return text, which is converted to Short on assignment.
                ' The LM getters have already replaced zero and non-numeric text with their
                ' defaults by this point.
                mintDailyPostMinutes = GetDailyPostMinutesLM()
                mintDailyPostStart = GetDailyPostStartLM()
                mintDailyPostStop = GetDailyPostStopLM()
            Else
                mstrInstallPath = GetInstallPath32()
                mstrDBServer = GetDBServerName32()
                mstrLMServer = GetLMServerName32()
                mstrDatabase = GetDatabaseName32()
                ' The 32 getters return the registry text unchanged. Text that cannot convert to
                ' Short makes this assignment throw, which skips the remaining reads and sends the
                ' message to the catch below.
                mintDailyPostMinutes = GetDailyPostMinutes32()
                mintDailyPostStart = GetDailyPostStart32()
                mintDailyPostStop = GetDailyPostStop32()
            End If
            ' The last-update value comes from the per-user settings key on both OS types, and its
            ' text is converted to Integer on assignment.
            mintLastUpdate = GetLastUpdateInstalledCU()
        Catch ex As Exception
            ' After an exception, every field not yet assigned keeps its declared default. The
            ' message is stored in strError and also appended to the log.
            mstrError = ex.Message
            AddToLog(mstrError, False)
        End Try
    End Sub

    '***** Validity checks
    Public Function CheckAdminValidity() As String
        '*** intended to check validity of Administrator account parameters
        CheckAdminValidity = " "
        Try
            ' The warning is produced only on a 64-bit OS for a non-administrator. Otherwise the
            ' result is the initial single space, so callers cannot test for an empty string to
            ' mean that no warning was raised.
            If bln64bitOS And Not blnIsAdmin Then
                CheckAdminValidity &= "***" & vbNewLine
                CheckAdminValidity &= "***NOTE: this program needs administrator rights in order function correctly. Exit the app and run again by right-clicking and selecting 'Run as Administrator'." & vbNewLine
                CheckAdminValidity &= "***" & vbNewLine
            End If
        Catch ex As Exception
            CheckAdminValidity &= "***ERROR: " & ex.Message & vbNewLine
        End Try

    End Function
    Public Function CheckInstallPathValidity() As String
        '*** intended to check validity of InstallPath related values
        CheckInstallPathValidity = " "
        Try
            ' On a 64-bit OS, a path with no "(x86)" anywhere gets the note. On a 32-bit OS the
            ' test is IndexOf > 0, so "c:\Program Files\X" passes there but gets the note on a
            ' 64-bit machine.
            If bln64bitOS Then
                If mstrInstallPath.IndexOf("(x86)") < 0 Then
                    CheckInstallPathValidity &= "***" & vbNewLine
                    CheckInstallPathValidity &= "***NOTE: Install path is not 64-bit format. The default path for 64-bit computers is 'c:\Program Files (x86)\SupplyLogic'." & vbNewLine
                    CheckInstallPathValidity &= "***" & vbNewLine
                End If
            Else
                If mstrInstallPath.IndexOf("(x86)") > 0 Then
                    CheckInstallPathValidity &= "***" & vbNewLine
                    CheckInstallPathValidity &= "***NOTE: Install path is not 32-bit format. The default path for 32-bit computers is 'c:\Program Files\SupplyLogic'." & vbNewLine
                    CheckInstallPathValidity &= "***" & vbNewLine
                End If
            End If
        Catch ex As Exception
            CheckInstallPathValidity &= "***ERROR: " & ex.Message & vbNewLine
        End Try
    End Function
    ''' <summary>
    ''' Reports through strLog rather than a return value, so callers read strLog afterwards. The
    ''' log is not cleared first, and any exception is swallowed without a message.
    ''' </summary>
    Public Sub CheckRegistryValidity()
        '*** intended to check validity of registry values
        Try
            Dim strX64Value As String = Blank
            If bln64bitOS Then
                ' GetInstallPathCU returns its default when the VirtualStore copy is missing. On
                ' such a machine, a mismatch is logged only if the LM path differs from that
                ' default.
                strX64Value = GetInstallPathCU()
                If mstrInstallPath.ToUpper <> strX64Value.ToUpper Then AddToLog("*** Install Path Settings don't match. ")
                If mstrInstallPath.IndexOf("(x86)") < 0 Then AddToLog("*** Install Path LM Setting is not correct. Install path by default is 'c:\Program Files (x86)\SupplyLogic' for 64-bit applications.", False)
                If strX64Value.IndexOf("(x86)") < 0 Then AddToLog("*** Install Path CU Setting is not correct. Install path by default is 'c:\Program Files (x86)\SupplyLogic' for 64-bit applications.", False)

                ' When the per-user copy is missing, the CU getter returns its error-marker
                ' default, so any real LM server name is logged as a mismatch.
                strX64Value = GetDBServerNameCU()
                If mstrDBServer.ToUpper <> strX64Value.ToUpper Then AddToLog("*** DB Server Name Settings don't match. DB Server Name by default is 'SLServerName\SL17' where SLServerName is your server name and SL17 is the SQL database instance.")
                ' The database name gets the same LM-against-CU comparison. A missing CU value
                ' yields the getter default, which matches an LM value equal to that default.
                strX64Value = GetDatabaseNameCU()
                If mstrDatabase.ToUpper <> strX64Value.ToUpper Then AddToLog("*** Database Name Settings don't match. Database name by default is 'Shakespeare'.", False)
            Else
                ' On a 32-bit OS nothing is compared against the per-user copy; only the path
                ' format and empty values are checked. Because the getters substitute defaults for
                ' missing values, a blank here means the stored text itself is empty.
                If mstrInstallPath.IndexOf("(x86)") > 0 Then AddToLog("*** Install Path Setting is not correct. Install path by default is 'c:\Program Files\SupplyLogic' for 32-bit applications.", False)
                If mstrDBServer.Trim.Length = 0 Then AddToLog("*** DB Server Name is blank. DB Server Name by default is 'SLServerName\SL17' where SLServerName is your server name and SL17 is the SQL database instance.", False)
                If mstrDatabase.Trim.Length = 0 Then AddToLog("*** Database Name is blank. Database name by default is 'Shakespeare'.", False)
            End If
        Catch ex As Exception
        End Try
    End Sub

    '***** UnZip, file folder, and shortcut Tasks
    Public Function UnZip(pstrZipPathFile As String, pstrExtractPath As String) As String
        ' The report starts with the request line. Each entry that fails adds an indented line
        ' with the entry name and the error, and extraction continues with the next entry.
        UnZip = "Unzip " & pstrZipPathFile & " to " & pstrExtractPath & vbNewLine
        Dim objZip As ZipArchive
        Try
            objZip = ZipFile.OpenRead(pstrZipPathFile)
            ' The base folder is made absolute and given a trailing separator, and an empty
            ' extract path means the current directory. The trailing separator keeps "C:\Out\"
            ' from matching "C:\Output\file" in the prefix test below.
            Dim strBasePath As String = Path.GetFullPath(If(String.IsNullOrEmpty(pstrExtractPath), ".", pstrExtractPath))
            If Not strBasePath.EndsWith(Path.DirectorySeparatorChar.ToString) Then strBasePath &= Path.DirectorySeparatorChar.ToString
            For Each objFile As ZipArchiveEntry In objZip.Entries
                Try
                    ' Each entry name is resolved against the extract folder. "..\x.txt" under
                    ' "C:\Out" resolves to "C:\x.txt", fails the prefix test and is reported
                    ' instead of written.
                    Dim strTargetPath As String = Path.GetFullPath(Path.Combine(pstrExtractPath, objFile.FullName))
                    If Not strTargetPath.StartsWith(strBasePath, StringComparison.OrdinalIgnoreCase) Then
                        Throw New IOException("Entry path is outside the extract folder.")
                    End If
                    ' Overwrite is True, so a file of the same name already in the target folder
                    ' is replaced.
                    objFile.ExtractToFile(strTargetPath, True)
                Catch ex As Exception
                    UnZip &= "   ***" & objFile.Name & " (" & ex.Message & ") " & vbNewLine
                End Try
            Next
            objZip.Dispose()
            UnZip &= "...unzip complete." & vbNewLine
        Catch ex As Exception
            ' Failures that happen before or outside the entry loop, such as a missing or
            ' unreadable archive, land here, and the report then omits the completion line.
            UnZip &= "*** " & ex.Message & vbNewLine
        End Try
    End Function
    Public Function CheckFolderStructure() As String
        CheckFolderStructure = Blank
        Try
            ' Each folder is reported through CheckFolder, with paths taken from the objSLRegistry
            ' instance rather than Me. The result reflects that instance's cached install path.
            ' Parents are listed before children, though Directory.CreateDirectory also creates
            ' any missing parent folders itself.
            CheckFolderStructure &= CheckFolder(objSLRegistry.strSLInstallCDPath)
            CheckFolderStructure &= CheckFolder(objSLRegistry.strSLMSAPath)
            CheckFolderStructure &= CheckFolder(objSLRegistry.strInstallPath)
            CheckFolderStructure &= CheckFolder(objSLRegistry.strSLApplicationPath)
            CheckFolderStructure &= CheckFolder(objSLRegistry.strSLAppBackupPath)
            CheckFolderStructure &= CheckFolder(objSLRegistry.strSLAppDownloadPath)
            CheckFolderStructure &= CheckFolder(objSLRegistry.strSLAppFontsPath)
            CheckFolderStructure &= CheckFolder(objSLRegistry.strSLAppTempPath)
            CheckFolderStructure &= CheckFolder(objSLRegistry.strSLAppUpdatePath)
            CheckFolderStructure &= CheckFolder(objSLRegistry.strSLAppUploadPath)
            CheckFolderStructure &= CheckFolder(objSLRegistry.strSLAppUserDocPath)
            CheckFolderStructure &= CheckFolder(objSLRegistry.strSLAppInvoicePath)
            CheckFolderStructure &= CheckFolder(objSLRegistry.strSLBackupPath)
            CheckFolderStructure &= CheckFolder(objSLRegistry.strSLDatabasePath)
            CheckFolderStructure &= CheckFolder(objSLRegistry.strSLImagesPath)
            CheckFolderStructure &= CheckFolder(objSLRegistry.strSLImageGraphicsPath)
        Catch ex As Exception
            CheckFolderStructure &= "*** Error: " & ex.Message
        End Try
    End Function
    Private Function CheckFolder(pstrFolder As String) As String
        ' Returns the path when the folder already exists, an empty string when it was just
        ' created, and the path with the error text when creation fails. The combined report
        ' therefore lists existing and failed folders but not newly created ones.
        CheckFolder = Blank
        Try
            If Directory.Exists(pstrFolder) Then
                CheckFolder &= pstrFolder & vbNewLine
            Else
                Try
                    Directory.CreateDirectory(pstrFolder)
                Catch ex As Exception
                    CheckFolder &= pstrFolder & "(" & ex.Message & ")." & vbNewLine
                End Try
            End If
        Catch ex As Exception
            CheckFolder &= pstrFolder & "(" & ex.Message & ")." & vbNewLine
        End Try

    End Function
    Public Function CreateShortcut(pstrAppPath As String, pstrAppName As String) As String
        CreateShortcut = "Creating shortcut for " & pstrAppName & vbNewLine
        Try
            ' Late-bound COM call to the Windows Script Host shell object. Member names on oWS and
            ' oLink are resolved at run time, so a wrong member name fails only when this method
            ' runs, and the error is added to the report.
            Dim oWS = CreateObject("WScript.Shell")
            Dim oLink
            ' The link goes on the current user's desktop and is named after the app, so
            ' pstrAppName "App" gives "App.lnk" there, pointing at "App.exe" inside pstrAppPath.
            Dim sLinkFile As String = oWS.SpecialFolders("Desktop") & "\" & pstrAppName & ".lnk"
            oLink = oWS.CreateShortcut(sLinkFile)
            oLink.TargetPath = oWS.ExpandEnvironmentStrings(pstrAppPath & "\" & pstrAppName & ".exe")
            oLink.WorkingDirectory = oWS.ExpandEnvironmentStrings(pstrAppPath)
            ' Window style 1 starts the program in a normal window.
            oLink.WindowStyle = 1
            oLink.IconLocation = pstrAppPath & "\" & pstrAppName & ".exe"
            oLink.Save()

            CreateShortcut &= "...created." & vbNewLine
        Catch ex As Exception
            CreateShortcut &= "***" & ex.Message & vbNewLine
        End Try
    End Function

    '***** Download Files and Software
    Public Function DownloadClientSoftware() As String
        ' The URL is the download-site setting with the file name appended directly, so the
        ' setting must end with its own separator. The file is saved in the install-CD folder that
        ' CheckFolderStructure creates.
        DownloadClientSoftware = "Downloading Client Software" & vbNewLine
        Try
            Dim strURL As String = My.Settings.strDownloadSite & objSLRegistry.strSLClientSoftwareFilename
            Dim strFilePath As String = Blank
            strFilePath = objSLRegistry.strSLInstallCDPath & "\" & objSLRegistry.strSLClientSoftwareFilename
            ' A False result from DownloadFile is turned into an exception carrying
            ' modSLUpdate.strError, so the report ends with that message instead of the success
            ' line.
            If Not DownloadFile(strURL, strFilePath) Then Throw New Exception(modSLUpdate.strError)
            DownloadClientSoftware &= "...software downloaded: " & strFilePath & vbNewLine
        Catch ex As Exception
            DownloadClientSoftware &= "*** " & ex.Message & vbNewLine
        End Try

    End Function
    Public Function DownloadSQLServer2019() As String
        DownloadSQLServer2019 = "Downloading SQL Server 2017 Software" & vbNewLine
        Try
            ' Same flow as DownloadClientSoftware, using the database-server package name for both
            ' the URL and the local file.
            Dim strURL As String = My.Settings.strDownloadSite & objSLRegistry.strSQLServer2019Filename
            Dim strFilePath As String = Blank
            strFilePath = objSLRegistry.strSLInstallCDPath & "\" & objSLRegistry.strSQLServer2019Filename
            If Not DownloadFile(strURL, strFilePath) Then Throw New Exception(modSLUpdate.strError)
            DownloadSQLServer2019 &= "...software downloaded: " & strFilePath & vbNewLine
        Catch ex As Exception
            DownloadSQLServer2019 &= "*** " & ex.Message & vbNewLine
        End Try
    End Function
    Public Function DownloadServerSoftware() As String
        DownloadServerSoftware = "Downloading Server Software" & vbNewLine
        Try
            ' Same flow as DownloadClientSoftware, using the server package name for both the URL
            ' and the local file.
            Dim strURL As String = My.Settings.strDownloadSite & objSLRegistry.strSLServerSoftwareFilename
            Dim strFilePath As String = Blank
            strFilePath = objSLRegistry.strSLInstallCDPath & "\" & objSLRegistry.strSLServerSoftwareFilename
            If Not DownloadFile(strURL, strFilePath) Then Throw New Exception(modSLUpdate.strError)
            DownloadServerSoftware &= "...software downloaded: " & strFilePath & vbNewLine
        Catch ex As Exception
            DownloadServerSoftware &= "*** " & ex.Message & vbNewLine
        End Try
    End Function

#Region "Private functions for registry LM Key CU KEY "
    Public ReadOnly Property blnIsAdmin() As Boolean
        Get
            ' Checks the current process token against the built-in Administrators role. Under
            ' UAC, a non-elevated process of an administrator account reports False, so the answer
            ' reflects elevation rather than account type.
            Dim identity = WindowsIdentity.GetCurrent()
            Dim principal = New WindowsPrincipal(identity)
            Return principal.IsInRole(WindowsBuiltInRole.Administrator)
        End Get
    End Property
    Public Function Is64BitOS() As Boolean
        '*** checks to see if the OS is 64-bit
        '*** returns False if not
        Try
            ' Reports the OS bitness even from a 32-bit process. If this fails, the result is
            ' False, which steers the constructor to the 32-bit subkey.
            Is64BitOS = System.Environment.Is64BitOperatingSystem
        Catch ex As Exception
            mstrError = ex.Message
            AddToLog(mstrError, False)
            Is64BitOS = False
        End Try
    End Function
    Public Function Is64BitProcess() As Boolean
        '*** checks to see if the running process is 64-bit
        '*** returns False if not
        Try
            Is64BitProcess = System.Environment.Is64BitProcess
        Catch ex As Exception
            mstrError = ex.Message
            AddToLog(mstrError, False)
            Is64BitProcess = False
        End Try
    End Function
    Public Function GetDeviceName() As String
        '*** returns device name
        Dim strDeviceNameError = "DeviceNameError"
        Try
            ' On failure, the fixed fallback text becomes the device name, so blnIsServer is then
            ' False for any real server name.
            GetDeviceName = System.Environment.MachineName
        Catch ex As Exception
            mstrError = ex.Message
            AddToLog(mstrError, False)
            GetDeviceName = strDeviceNameError
        End Try
    End Function

    Public Function GetInstallPathLM() As String
        '*** get value of InstallPath key from registry. Must be called from elevated program.
        Dim strDefault As String = "c:\Program Files (x86)\SupplyLogic"
        GetInstallPathLM = strDefault
        Try
            ' On failure, the catch returns this OS-dependent default: the "(x86)" path on a
            ' 64-bit OS and the plain Program Files path otherwise.
            If Not Is64BitOS() Then strDefault = "c:\Program Files\SupplyLogic"
            Dim strKeyName As String = "InstallPath"
            ' A missing subkey makes OpenSubKey return Nothing, and a missing value makes GetValue
            ' return Nothing. Either way the next call throws and the catch supplies the default,
            ' which is how every getter in this class handles absent settings.
            GetInstallPathLM = RegistryKeyLMx32.OpenSubKey(mstrAdminSubKey).GetValue(strKeyName)
            ' Cuts the text at an embedded null character. A stored "C:\Path" followed by a null
            ' and leftover characters becomes "C:\Path".
            Dim intPos As Short = GetInstallPathLM.IndexOf(vbNullChar)
            If intPos > 0 Then GetInstallPathLM = GetInstallPathLM.Substring(0, intPos)
            RegistryKeyLMx32.Close()
        Catch ex As Exception
            GetInstallPathLM = strDefault
            ' Failures here set strError but, unlike the 32 getters, are not added to the log.
            mstrError = "***** ERROR:GetInstallPath:" & ex.Message
        End Try
    End Function   '***** part of CheckRegistryValidity
    Public Function GetDBServerNameLM() As String
        '*** get value of DBServerName key from registry. Must be called from elevated program.
        Dim strDefault As String = "SLSError\SQLError"
        ' This fallback flows into strServerName, blnIsServer and both connection strings when the
        ' DBServerName value is missing.
        GetDBServerNameLM = strDefault
        Try
            Dim strKeyName As String = "DBServerName"
            GetDBServerNameLM = RegistryKeyLMx32.OpenSubKey(mstrAdminSubKey).GetValue(strKeyName)
            Dim intPos As Short = GetDBServerNameLM.IndexOf(vbNullChar)
            If intPos > 0 Then GetDBServerNameLM = GetDBServerNameLM.Substring(0, intPos)
            RegistryKeyLMx32.Close()
        Catch ex As Exception
            GetDBServerNameLM = strDefault
            mstrError = "***** ERROR:GetDBServerName:" & ex.Message
        End Try
    End Function   '**** part of: CheckRegistryValidity
    Public Function GetLMServerNameLM() As String
        '*** get value of LockManagerName key from registry. Must be called from elevated program.
        Dim strDefault As String = "SLSError"
        ' When LockManagerName is missing, this fallback is returned and cached as the
        ' lock-manager server.
        GetLMServerNameLM = strDefault
        Try
            Dim strKeyName As String = "LockManagerName"
            GetLMServerNameLM = RegistryKeyLMx32.OpenSubKey(mstrAdminSubKey).GetValue(strKeyName)
            Dim intPos As Short = GetLMServerNameLM.IndexOf(vbNullChar)
            If intPos > 0 Then GetLMServerNameLM = GetLMServerNameLM.Substring(0, intPos)
            RegistryKeyLMx32.Close()
        Catch ex As Exception
            GetLMServerNameLM = strDefault
            mstrError = "***** ERROR:GetLMServerNameLM:" & ex.Message
        End Try
    End Function
    Public Function GetDatabaseNameLM() As String
        '*** get value of DatabaseName key from registry. 
        '*** only called in x64 Windows. 
        '*** Must be called from elevated program.
        Dim strDefault As String = "Shakespeare"
        Dim strValue As String = ""
        GetDatabaseNameLM = strDefault
        Try
            Dim strKeyName As String = "DatabaseName"
            ' Reads into a local first, so the function result stays the default until the value
            ' has been read and trimmed.
            strValue = RegistryKeyLMx32.OpenSubKey(mstrAdminSubKey).GetValue(strKeyName)
            Dim intPos As Short = strValue.IndexOf(vbNullChar)
            If intPos > 0 Then strValue = strValue.Substring(0, intPos)
            GetDatabaseNameLM = strValue
            RegistryKeyLMx32.Close()
        Catch ex As Exception
            GetDatabaseNameLM = strDefault
            mstrError = "***** ERROR:GetDatabaseName:" & ex.Message
        End Try
    End Function  '***** part of: CheckRegistryValidity
    Public Function GetDailyPostMinutesLM() As String
        '*** get value of strDailyPostMinutes key from registry. 
        Dim strDefault As String = "20"
        GetDailyPostMinutesLM = strDefault
        Try
            Dim strKeyName As String = "TMDailyPostMinutes"
            GetDailyPostMinutesLM = RegistryKeyLMx32.OpenSubKey(mstrAdminSubKey).GetValue(strKeyName)
            Dim intPos As Short = GetDailyPostMinutesLM.IndexOf(vbNullChar)
            If intPos > 0 Then GetDailyPostMinutesLM = GetDailyPostMinutesLM.Substring(0, intPos)
            ' Val tests the leading number. "0", an empty string and text with no leading digits
            ' such as "abc" all become "20", while "45min" is kept as it is because Val reads 45.
            If Val(GetDailyPostMinutesLM) = 0 Then GetDailyPostMinutesLM = strDefault
            RegistryKeyLMx32.Close()
        Catch ex As Exception
            GetDailyPostMinutesLM = strDefault
            mstrError = "***** ERROR:GetDailyPostMinutesLM:" & ex.Message
        End Try
    End Function  '**** not part of registry_validity checks
    Public Function GetDailyPostStartLM() As String
        '*** get value of strDailyPostStart key from registry. 
        '*** only called in x64 Windows. Must be called from elevated program.
        Dim strDefault As String = "1"
        GetDailyPostStartLM = strDefault
        Try
            Dim strKeyName As String = "TMDailyPostStart"
            GetDailyPostStartLM = RegistryKeyLMx32.OpenSubKey(mstrAdminSubKey).GetValue(strKeyName)
            Dim intPos As Short = GetDailyPostStartLM.IndexOf(vbNullChar)
            If intPos > 0 Then GetDailyPostStartLM = GetDailyPostStartLM.Substring(0, intPos)
            ' Zero or non-numeric text falls back to "1", the same rule as for the minutes value.
            If Val(GetDailyPostStartLM) = 0 Then GetDailyPostStartLM = strDefault
            RegistryKeyLMx32.Close()
        Catch ex As Exception
            GetDailyPostStartLM = strDefault
            mstrError = "***** ERROR:GetDailyPostStartLM:" & ex.Message
        End Try
    End Function  '**** not part of registry_validity checks
    Public Function GetDailyPostStopLM() As String
        '*** get value of strDailyPostStop key from registry. 
        '*** only called in x64 Windows. Must be called from elevated program.
        Dim strDefault As String = "5"
        GetDailyPostStopLM = strDefault
        Try
            Dim strKeyName As String = "TMDailyPostEnd"
            ' The stop value is stored under TMDailyPostEnd, the name SetDailyPostStopLM also
            ' writes, and zero or non-numeric text falls back to "5".
            GetDailyPostStopLM = RegistryKeyLMx32.OpenSubKey(mstrAdminSubKey).GetValue(strKeyName)
            Dim intPos As Short = GetDailyPostStopLM.IndexOf(vbNullChar)
            If intPos > 0 Then GetDailyPostStopLM = GetDailyPostStopLM.Substring(0, intPos)
            If Val(GetDailyPostStopLM) = 0 Then GetDailyPostStopLM = strDefault
            RegistryKeyLMx32.Close()
        Catch ex As Exception
            GetDailyPostStopLM = strDefault
            mstrError = "***** ERROR:GetDailyPostStopLM:" & ex.Message
        End Try
    End Function
    Public Function SetInstallPathLM(pstrNewValue As String) As Boolean
        Try
            Dim strKeyName As String = "InstallPath"
            ' Passing True requests write access. A missing subkey returns Nothing, so SetValue
            ' throws, nothing is created and the method returns False. A string value is stored as
            ' a registry string.
            RegistryKeyLMx32.OpenSubKey(mstrAdminSubKey, True).SetValue(strKeyName, pstrNewValue.ToString)
            RegistryKeyLMx32.Close()
            ' Re-reading through the getter keeps the cached path equal to what a new instance
            ' would load, including null trimming and the fallback default.
            mstrInstallPath = GetInstallPathLM()
            SetInstallPathLM = True
        Catch ex As Exception
            mstrError = "***** ERROR:SetInstallPathLM:" & ex.Message
            SetInstallPathLM = False
        End Try
    End Function
    Public Function SetDBServerNameLM(pstrNewValue As String) As Boolean
        '*** set value of "DBServerName" key in registry.
        Try
            Dim strKeyName As String = "DBServerName"
            RegistryKeyLMx32.OpenSubKey(mstrAdminSubKey, True).SetValue(strKeyName, pstrNewValue.ToString)

            RegistryKeyLMx32.Close()
            ' The refresh also changes strServerName, blnIsServer and the connection strings,
            ' since those are derived from this field on each read.
            mstrDBServer = GetDBServerNameLM()
            SetDBServerNameLM = True
        Catch ex As Exception
            mstrError = "***** ERROR:SetDBServerNameLM:" & ex.Message
            SetDBServerNameLM = False
        End Try
    End Function
    Public Function SetLMServerNameLM(pstrNewValue As String) As Boolean
        '*** set value of "LMServerName" key in registry.
        Try
            Dim strKeyName As String = "LockManagerName"
            RegistryKeyLMx32.OpenSubKey(mstrAdminSubKey, True).SetValue(strKeyName, pstrNewValue.ToString)

            RegistryKeyLMx32.Close()
            ' The cached lock-manager name is refreshed from the registry rather than taken from
            ' pstrNewValue, so it holds exactly what the getter returns.
            mstrLMServer = GetLMServerNameLM()
            SetLMServerNameLM = True
        Catch ex As Exception
            mstrError = "***** ERROR:SetLMServerNameLM:" & ex.Message
            SetLMServerNameLM = False
        End Try
    End Function
    Public Function SetDatabaseNameLM(pstrNewValue As String) As Boolean
        '*** set value of "DatabaseName" key in registry.
        Try   '*** set values in Wow64 registry location
            Dim strKeyName As String = "DatabaseName"
            RegistryKeyLMx32.OpenSubKey(mstrAdminSubKey, True).SetValue(strKeyName, pstrNewValue.ToString)
            RegistryKeyLMx32.Close()
            ' Refreshes the cached database name used by the connection-string properties.
            mstrDatabase = GetDatabaseNameLM()
            SetDatabaseNameLM = True
        Catch ex As Exception
            mstrError = "***** ERROR:SetDatabaseNameLM:" & ex.Message
            SetDatabaseNameLM = False
        End Try
    End Function
    Public Function SetDailyPostMinutesLM(pstrNewValue As String) As Boolean
        '*** set value of "strDailyPostMinutes" key in registry.
        Try
            Dim strKeyName As String = "TMDailyPostMinutes"
            RegistryKeyLMx32.OpenSubKey(mstrAdminSubKey, True).SetValue(strKeyName, pstrNewValue.ToString)
            RegistryKeyLMx32.Close()
            ' The re-read applies the getter's rule, so writing "0" stores the text "0" but sets
            ' the cached minutes to 20.
            mintDailyPostMinutes = GetDailyPostMinutesLM()
            SetDailyPostMinutesLM = True
        Catch ex As Exception
            mstrError = "***** ERROR:SetDailyPostMinutesLM:" & ex.Message
            SetDailyPostMinutesLM = False
        End Try
    End Function
    Public Function SetDailyPostStartLM(pstrNewValue As String) As Boolean
        '*** set value of "strDailyPostStart" key in x64 registry.
        Try
            Dim strKeyName As String = "TMDailyPostStart"
            RegistryKeyLMx32.OpenSubKey(mstrAdminSubKey, True).SetValue(strKeyName, pstrNewValue.ToString)
            RegistryKeyLMx32.Close()
            ' Same refresh rule: writing "0" or non-numeric text caches the getter fallback of 1.
            mintDailyPostStart = GetDailyPostStartLM()
            SetDailyPostStartLM = True
        Catch ex As Exception
            mstrError = "***** ERROR:SetDailyPostStartLM:" & ex.Message
            SetDailyPostStartLM = False
        End Try
    End Function
    Public Function SetDailyPostStopLM(pstrNewValue As String) As Boolean
        '*** set value of "strDailyPostStop" key in x64 registry.
        Try
            Dim strKeyName As String = "TMDailyPostEnd"
            RegistryKeyLMx32.OpenSubKey(mstrAdminSubKey, True).SetValue(strKeyName, pstrNewValue.ToString)
            RegistryKeyLMx32.Close()
            ' Same refresh rule: writing "0" or non-numeric text caches the getter fallback of 5.
            mintDailyPostStop = GetDailyPostStopLM()
            SetDailyPostStopLM = True
        Catch ex As Exception
            mstrError = "***** ERROR:SetDailyPostStopLM:" & ex.Message
            SetDailyPostStopLM = False
        End Try
    End Function

    '**** Current Users
    Public Function GetInstallPathCU() As String
        '*** get value of InstallPath key from registry. Must be called from elevated program.
        Dim strDefault As String = "c:\Program Files (x86)\SupplyLogic"
        ' Reads the per-user VirtualStore copy. The fallback depends on OS bitness the same way it
        ' does in GetInstallPathLM.
        GetInstallPathCU = strDefault
        Try
            If Not Is64BitOS() Then strDefault = "c:\Program Files\SupplyLogic"
            Dim strKeyName As String = "InstallPath"
            ' Missing per-user copies are common, since they exist only after virtualized writes.
            ' The default then stands in for the value.
            GetInstallPathCU = RegistryKeyCUx32.OpenSubKey(mstrRegularSubKey).GetValue(strKeyName)
            Dim intPos As Short = GetInstallPathCU.IndexOf(vbNullChar)
            If intPos > 0 Then GetInstallPathCU = GetInstallPathCU.Substring(0, intPos)
            RegistryKeyCUx32.Close()
        Catch ex As Exception
            GetInstallPathCU = strDefault
            mstrError = "***** ERROR:GetInstallPath:" & ex.Message
        End Try
    End Function
    Public Function GetDBServerNameCU() As String
        '*** get value of DBServerName key from registry. Must be called from elevated program.
        Dim strDefault As String = "SLSError\SQLError"
        GetDBServerNameCU = strDefault
        Try
            Dim strKeyName As String = "DBServerName"
            ' Returns the error-marker default when the per-user value is missing, which
            ' CheckRegistryValidity then reports as a mismatch.
            GetDBServerNameCU = RegistryKeyCUx32.OpenSubKey(mstrRegularSubKey).GetValue(strKeyName)
            Dim intPos As Short = GetDBServerNameCU.IndexOf(vbNullChar)
            If intPos > 0 Then GetDBServerNameCU = GetDBServerNameCU.Substring(0, intPos)
            RegistryKeyCUx32.Close()
        Catch ex As Exception
            GetDBServerNameCU = strDefault
            mstrError = "***** ERROR:GetDBServerName:" & ex.Message
        End Try
    End Function
    Public Function GetLMServerNameCU() As String
        '*** get value of LockManagerName key from registry. Must be called from elevated program.
        Dim strDefault As String = "SLSError"
        GetLMServerNameCU = strDefault
        Try
            Dim strKeyName As String = "LockManagerName"
            GetLMServerNameCU = RegistryKeyCUx32.OpenSubKey(mstrRegularSubKey).GetValue(strKeyName)
            Dim intPos As Short = GetLMServerNameCU.IndexOf(vbNullChar)
            If intPos > 0 Then GetLMServerNameCU = GetLMServerNameCU.Substring(0, intPos)
            RegistryKeyCUx32.Close()
        Catch ex As Exception
            GetLMServerNameCU = strDefault
            mstrError = "***** ERROR:GetLMServerNameCU:" & ex.Message
        End Try
    End Function
    Public Function GetDatabaseNameCU() As String
        '*** get value of DatabaseName key from registry. 
        '*** Must be called from elevated program.
        Dim strDefault As String = "Shakespeare"
        Dim strValue As String = ""
        GetDatabaseNameCU = strDefault
        Try
            Dim strKeyName As String = "DatabaseName"
            ' Reads into a local first, so the default stays in the result until the value has
            ' been read and trimmed.
            strValue = RegistryKeyCUx32.OpenSubKey(mstrRegularSubKey).GetValue(strKeyName)
            Dim intPos As Short = strValue.IndexOf(vbNullChar)
            If intPos > 0 Then strValue = strValue.Substring(0, intPos)
            GetDatabaseNameCU = strValue
            RegistryKeyCUx32.Close()
        Catch ex As Exception
            GetDatabaseNameCU = strDefault
            mstrError = "***** ERROR:GetDatabaseName:" & ex.Message
        End Try
    End Function
    Public Function GetDailyPostMinutesCU() As String
        '*** get value of strDailyPostMinutes key from registry. 
        Dim strDefault As String = "20"
        GetDailyPostMinutesCU = strDefault
        Try
            Dim strKeyName As String = "TMDailyPostMinutes"
            ' Unlike the LM version, zero or non-numeric text is returned unchanged; only a
            ' missing value yields "20".
            GetDailyPostMinutesCU = RegistryKeyCUx32.OpenSubKey(mstrRegularSubKey).GetValue(strKeyName)
            Dim intPos As Short = GetDailyPostMinutesCU.IndexOf(vbNullChar)
            If intPos > 0 Then GetDailyPostMinutesCU = GetDailyPostMinutesCU.Substring(0, intPos)
            RegistryKeyCUx32.Close()
        Catch ex As Exception
            GetDailyPostMinutesCU = strDefault
            mstrError = "***** ERROR:GetDailyPostMinutesCU:" & ex.Message
        End Try
    End Function
    Public Function GetDailyPostStartCU() As String
        '*** get value of strDailyPostStart key from registry. 
        Dim strDefault As String = "1"
        GetDailyPostStartCU = strDefault
        Try
            Dim strKeyName As String = "TMDailyPostStart"
            ' Returns the stored text as it is, with "1" only when the value or subkey is missing.
            GetDailyPostStartCU = RegistryKeyCUx32.OpenSubKey(mstrRegularSubKey).GetValue(strKeyName)
            Dim intPos As Short = GetDailyPostStartCU.IndexOf(vbNullChar)
            If intPos > 0 Then GetDailyPostStartCU = GetDailyPostStartCU.Substring(0, intPos)
            RegistryKeyCUx32.Close()
        Catch ex As Exception
            GetDailyPostStartCU = strDefault
            mstrError = "***** ERROR:GetDailyPostStartCU:" & ex.Message
        End Try
    End Function
    Public Function GetDailyPostStopCU() As String
        '*** get value of strDailyPostStop key from registry. 
        Dim strDefault As String = "5"
        GetDailyPostStopCU = strDefault
        Try
            Dim strKeyName As String = "TMDailyPostEnd"
            ' Reads TMDailyPostEnd like the LM and 32 versions, returning "5" only when the value
            ' or subkey is missing.
            GetDailyPostStopCU = RegistryKeyCUx32.OpenSubKey(mstrRegularSubKey).GetValue(strKeyName)
            Dim intPos As Short = GetDailyPostStopCU.IndexOf(vbNullChar)
            If intPos > 0 Then GetDailyPostStopCU = GetDailyPostStopCU.Substring(0, intPos)
            RegistryKeyCUx32.Close()
        Catch ex As Exception
            GetDailyPostStopCU = strDefault
            mstrError = "***** ERROR:GetDailyPostStopCU:" & ex.Message
        End Try
    End Function
    Public Function SetInstallPathCU(pstrNewValue As String) As Boolean
        Try
            Dim strKeyName As String = "InstallPath"
            ' Writes only the per-user copy and leaves mstrInstallPath unchanged, so the path
            ' properties keep showing the value read at construction or by an LM setter.
            RegistryKeyCUx32.OpenSubKey(mstrRegularSubKey, True).SetValue(strKeyName, pstrNewValue.ToString)
            RegistryKeyCUx32.Close()
            SetInstallPathCU = True
        Catch ex As Exception
            mstrError = "***** ERROR:SetInstallPathCU:" & ex.Message
            SetInstallPathCU = False
        End Try
    End Function
    Public Function SetDBServerNameCU(pstrNewValue As String) As Boolean
        '*** set value of "DBServerName" key in registry.
        Try
            Dim strKeyName As String = "DBServerName"
            ' Per-user write only; the cached server name and the properties derived from it do
            ' not change.
            RegistryKeyCUx32.OpenSubKey(mstrRegularSubKey, True).SetValue(strKeyName, pstrNewValue.ToString)

            RegistryKeyCUx32.Close()
            SetDBServerNameCU = True
        Catch ex As Exception
            mstrError = "***** ERROR:SetDBServerNameCU:" & ex.Message
            SetDBServerNameCU = False
        End Try
    End Function
    Public Function SetLMServerNameCU(pstrNewValue As String) As Boolean
        '*** set value of "LMServerName" key in registry.
        Try
            Dim strKeyName As String = "LockManagerName"
            ' Per-user write only; the cached lock-manager name does not change.
            RegistryKeyCUx32.OpenSubKey(mstrRegularSubKey, True).SetValue(strKeyName, pstrNewValue.ToString)

            RegistryKeyCUx32.Close()
            SetLMServerNameCU = True
        Catch ex As Exception
            mstrError = "***** ERROR:SetLMServerNameCU:" & ex.Message
            SetLMServerNameCU = False
        End Try
    End Function
    Public Function SetDatabaseNameCU(pstrNewValue As String) As Boolean
        '*** set value of "DatabaseName" key in registry.
        Try   '*** set values in Wow64 registry location
            Dim strKeyName As String = "DatabaseName"
            ' Per-user write only; the cached database name and the connection strings do not
            ' change.
            RegistryKeyCUx32.OpenSubKey(mstrRegularSubKey, True).SetValue(strKeyName, pstrNewValue.ToString)
            RegistryKeyCUx32.Close()
            SetDatabaseNameCU = True
        Catch ex As Exception
            mstrError = "***** ERROR:SetDatabaseNameCU:" & ex.Message
            SetDatabaseNameCU = False
        End Try
    End Function

    '**** Regular registry for 32-bit machines
    Public Function GetInstallPath32() As String
        '*** get value of InstallPath key from registry. Must be called from elevated program.
        Dim strDefault As String = "c:\Program Files\SupplyLogic"
        ' Used on a 32-bit OS. It reads SOFTWARE directly under the 32-bit machine view and, on
        ' failure, sets strError and also appends to the log.
        GetInstallPath32 = strDefault
        Try
            Dim strKeyName As String = "InstallPath"
            GetInstallPath32 = RegistryKeyLMx32.OpenSubKey(mstr32BitSubKey).GetValue(strKeyName)
            Dim intPos As Short = GetInstallPath32.IndexOf(vbNullChar)
            If intPos > 0 Then GetInstallPath32 = GetInstallPath32.Substring(0, intPos)
            RegistryKeyLMx32.Close()
        Catch ex As Exception
            GetInstallPath32 = strDefault
            mstrError = "***** ERROR:GetInstallPath:" & ex.Message
            ' Logging here means a missing setting on a 32-bit OS shows up in strLog, which the LM
            ' getters do not do.
            AddToLog(mstrError)
        End Try
    End Function
    Public Function GetDBServerName32() As String
        '*** get value of DBServerName key from registry. Must be called from elevated program.
        Dim strDefault As String = "SLSError\SQLError"
        GetDBServerName32 = strDefault
        Try
            Dim strKeyName As String = "DBServerName"
            ' A missing value gives the error-marker default, which then feeds strServerName and
            ' the connection strings on a 32-bit OS.
            GetDBServerName32 = RegistryKeyLMx32.OpenSubKey(mstr32BitSubKey).GetValue(strKeyName)
            Dim intPos As Short = GetDBServerName32.IndexOf(vbNullChar)
            If intPos > 0 Then GetDBServerName32 = GetDBServerName32.Substring(0, intPos)
            RegistryKeyLMx32.Close()
        Catch ex As Exception
            GetDBServerName32 = strDefault
            mstrError = "***** ERROR:GetDBServerName:" & ex.Message
            AddToLog(mstrError)
        End Try
    End Function
    Public Function GetLMServerName32() As String
        '*** get value of LockManagerName key from registry. Must be called from elevated program.
        Dim strDefault As String = "SLSError"
        GetLMServerName32 = strDefault
        Try
            Dim strKeyName As String = "LockManagerName"
            GetLMServerName32 = RegistryKeyLMx32.OpenSubKey(mstr32BitSubKey).GetValue(strKeyName)
            Dim intPos As Short = GetLMServerName32.IndexOf(vbNullChar)
            If intPos > 0 Then GetLMServerName32 = GetLMServerName32.Substring(0, intPos)
            RegistryKeyLMx32.Close()
        Catch ex As Exception
            GetLMServerName32 = strDefault
            mstrError = "***** ERROR:GetLMServerName32:" & ex.Message
            AddToLog(mstrError)
        End Try
    End Function
    Public Function GetDatabaseName32() As String
        '*** get value of DatabaseName key from registry. 
        '*** Must be called from elevated program.
        Dim strDefault As String = "Shakespeare"
        Dim strValue As String = ""
        GetDatabaseName32 = strDefault
        Try
            Dim strKeyName As String = "DatabaseName"
            ' Reads into a local first, so the default stays until the value has been read and
            ' trimmed.
            strValue = RegistryKeyLMx32.OpenSubKey(mstr32BitSubKey).GetValue(strKeyName)
            Dim intPos As Short = strValue.IndexOf(vbNullChar)
            If intPos > 0 Then strValue = strValue.Substring(0, intPos)
            GetDatabaseName32 = strValue
            RegistryKeyLMx32.Close()
        Catch ex As Exception
            GetDatabaseName32 = strDefault
            mstrError = "***** ERROR:GetDatabaseName:" & ex.Message
            AddToLog(mstrError)
        End Try
    End Function
    Public Function GetDailyPostMinutes32() As String
        '*** get value of strDailyPostMinutes key from registry. 
        Dim strDefault As String = "20"
        GetDailyPostMinutes32 = strDefault
        Try
            Dim strKeyName As String = "TMDailyPostMinutes"
            ' Returned unchanged, with no fallback for zero or non-numeric text; the constructor's
            ' conversion to Short then decides whether the text is usable.
            GetDailyPostMinutes32 = RegistryKeyLMx32.OpenSubKey(mstr32BitSubKey).GetValue(strKeyName)
            Dim intPos As Short = GetDailyPostMinutes32.IndexOf(vbNullChar)
            If intPos > 0 Then GetDailyPostMinutes32 = GetDailyPostMinutes32.Substring(0, intPos)
            RegistryKeyLMx32.Close()
        Catch ex As Exception
            GetDailyPostMinutes32 = strDefault
            mstrError = "***** ERROR:GetDailyPostMinutes32:" & ex.Message
            AddToLog(mstrError)
        End Try
    End Function
    Public Function GetDailyPostStart32() As String
        '*** get value of strDailyPostStart key from registry. 
        Dim strDefault As String = "1"
        GetDailyPostStart32 = strDefault
        Try
            Dim strKeyName As String = "TMDailyPostStart"
            ' Same as the minutes getter: the stored text is returned as it is, and "1" is used
            ' only when the value is missing.
            GetDailyPostStart32 = RegistryKeyLMx32.OpenSubKey(mstr32BitSubKey).GetValue(strKeyName)
            Dim intPos As Short = GetDailyPostStart32.IndexOf(vbNullChar)
            If intPos > 0 Then GetDailyPostStart32 = GetDailyPostStart32.Substring(0, intPos)
            RegistryKeyLMx32.Close()
        Catch ex As Exception
            GetDailyPostStart32 = strDefault
            mstrError = "***** ERROR:GetDailyPostStart32:" & ex.Message
            AddToLog(mstrError)
        End Try
    End Function
    Public Function GetDailyPostStop32() As String
        '*** get value of strDailyPostStop key from registry. 
        Dim strDefault As String = "5"
        GetDailyPostStop32 = strDefault
        Try
            Dim strKeyName As String = "TMDailyPostEnd"
            ' Reads TMDailyPostEnd, the same value name the LM and CU versions use.
            GetDailyPostStop32 = RegistryKeyLMx32.OpenSubKey(mstr32BitSubKey).GetValue(strKeyName)
            Dim intPos As Short = GetDailyPostStop32.IndexOf(vbNullChar)
            If intPos > 0 Then GetDailyPostStop32 = GetDailyPostStop32.Substring(0, intPos)
            RegistryKeyLMx32.Close()
        Catch ex As Exception
            GetDailyPostStop32 = strDefault
            mstrError = "***** ERROR:GetDailyPostStop32:" & ex.Message
            AddToLog(mstrError)
        End Try
    End Function
    Public Function SetInstallPath32(pstrNewValue As String) As Boolean
        '*** set value of "InstallPath" key in registry.
        Try
            Dim strKeyName As String = "InstallPath"
            RegistryKeyLMx32.OpenSubKey(mstr32BitSubKey, True).SetValue(strKeyName, pstrNewValue.ToString)

            RegistryKeyLMx32.Close()
            ' The value is written but the cached field is not refreshed, so the properties keep
            ' the constructor's value until a new instance reads the registry again.
            SetInstallPath32 = True
        Catch ex As Exception
            mstrError = "***** ERROR:SetInstallPath32:" & ex.Message
            AddToLog(mstrError)
            SetInstallPath32 = False
        End Try
    End Function
    Public Function SetDBServerName32(pstrNewValue As String) As Boolean
        '*** set value of "DBServerName" key in registry.
        Try
            Dim strKeyName As String = "DBServerName"
            ' Writes the 32-bit machine copy only. The cached server name, strServerName and the
            ' connection strings keep their earlier value.
            RegistryKeyLMx32.OpenSubKey(mstr32BitSubKey, True).SetValue(strKeyName, pstrNewValue.ToString)

            RegistryKeyLMx32.Close()
            SetDBServerName32 = True
        Catch ex As Exception
            mstrError = "***** ERROR:SetDBServerName32:" & ex.Message
            AddToLog(mstrError)
            SetDBServerName32 = False
        End Try
    End Function
    Public Function SetLMServerName32(pstrNewValue As String) As Boolean
        '*** set value of "LMServerName" key in registry.
        Try
            Dim strKeyName As String = "LockManagerName"
            ' Writes the lock-manager value without refreshing mstrLMServer.
            RegistryKeyLMx32.OpenSubKey(mstr32BitSubKey, True).SetValue(strKeyName, pstrNewValue.ToString)

            RegistryKeyLMx32.Close()
            SetLMServerName32 = True
        Catch ex As Exception
            mstrError = "***** ERROR:SetLMServerName32:" & ex.Message
            AddToLog(mstrError)
            SetLMServerName32 = False
        End Try
    End Function
    Public Function SetDatabaseName32(pstrNewValue As String) As Boolean
        '*** set value of "DatabaseName" key in registry.
        Try   '*** set values in Wow64 registry location
            Dim strKeyName As String = "DatabaseName"
            ' Writes the database value without refreshing mstrDatabase or the connection strings.
            RegistryKeyLMx32.OpenSubKey(mstr32BitSubKey, True).SetValue(strKeyName, pstrNewValue.ToString)
            RegistryKeyLMx32.Close()
            SetDatabaseName32 = True
        Catch ex As Exception
            mstrError = "***** ERROR:SetDatabaseName32:" & ex.Message
            AddToLog(mstrError)
            SetDatabaseName32 = False
        End Try
    End Function
    Public Function SetDailyPostMinutes32(pstrNewValue As String) As Boolean
        '*** set value of "strDailyPostMinutes" key in registry.
        Try
            Dim strKeyName As String = "TMDailyPostMinutes"
            ' The text is written as given. The 32 getter later returns it unchanged, so "0" stays
            ' "0" instead of becoming the default.
            RegistryKeyLMx32.OpenSubKey(mstr32BitSubKey, True).SetValue(strKeyName, pstrNewValue.ToString)
            RegistryKeyLMx32.Close()
            SetDailyPostMinutes32 = True
        Catch ex As Exception
            mstrError = "***** ERROR:SetDailyPostMinutes32:" & ex.Message
            AddToLog(mstrError)
            SetDailyPostMinutes32 = False
        End Try
    End Function
    Public Function SetDailyPostStart32(pstrNewValue As String) As Boolean
        '*** set value of "strDailyPostStart" key in registry.
        Try
            Dim strKeyName As String = "TMDailyPostStart"
            ' The start value is written as given, and the cached start is not refreshed.
            RegistryKeyLMx32.OpenSubKey(mstr32BitSubKey, True).SetValue(strKeyName, pstrNewValue.ToString)
            RegistryKeyLMx32.Close()
            SetDailyPostStart32 = True
        Catch ex As Exception
            mstrError = "***** ERROR:SetDailyPostStart32:" & ex.Message
            AddToLog(mstrError)
            SetDailyPostStart32 = False
        End Try
    End Function
    Public Function SetDailyPostStop32(pstrNewValue As String) As Boolean
        '*** set value of "strDailyPostStop" key in registry.
        Try
            Dim strKeyName As String = "TMDailyPostEnd"
            ' Stored under TMDailyPostEnd as given, and the cached stop value is not refreshed.
            RegistryKeyLMx32.OpenSubKey(mstr32BitSubKey, True).SetValue(strKeyName, pstrNewValue.ToString)
            RegistryKeyLMx32.Close()
            SetDailyPostStop32 = True
        Catch ex As Exception
            mstrError = "***** ERROR:SetDailyPostStop32:" & ex.Message
            AddToLog(mstrError)
            SetDailyPostStop32 = False
        End Try
    End Function

    'for last update installed
    Public Function GetLastUpdateInstalledCU() As String
        '*** get value of LastUpdateInstalled key from registry.
        Dim strDefault As String = "1000"
        GetLastUpdateInstalledCU = strDefault
        Try
            Dim strKeyName As String = "LastUpdateInstalled"
            ' Reads the per-user settings key; when the key or value is missing, the fallback
            ' "1000" is returned and logged.
            GetLastUpdateInstalledCU = RegistryKeyCUx32.OpenSubKey(mstrRegularLastUpdateKey).GetValue(strKeyName)
            Dim intPos As Short = GetLastUpdateInstalledCU.IndexOf(vbNullChar)
            If intPos > 0 Then GetLastUpdateInstalledCU = GetLastUpdateInstalledCU.Substring(0, intPos)
            RegistryKeyCUx32.Close()
        Catch ex As Exception
            GetLastUpdateInstalledCU = strDefault
            mstrError = "***** ERROR:GetLastUpdateInstalledCU:" & ex.Message
            AddToLog(mstrError)
        End Try
    End Function
    Public Function SetLastUpdateInstalledCU(pintNewUpdate As Integer) As Boolean
        Try
            Dim strKeyName As String = "LastUpdateInstalled"
            ' The integer is stored as its decimal text, so 2701 becomes "2701", the string form
            ' that GetSetting reads back. If the key does not exist yet, OpenSubKey returns
            ' Nothing and the method returns False without creating it.
            RegistryKeyCUx32.OpenSubKey(mstrRegularLastUpdateKey, True).SetValue(strKeyName, pintNewUpdate.ToString)
            RegistryKeyCUx32.Close()
            ' The re-read converts the stored text back to Integer for intLastUpdate, so the
            ' property matches the registry right after a successful write.
            mintLastUpdate = GetLastUpdateInstalledCU()
            SetLastUpdateInstalledCU = True
        Catch ex As Exception
            mstrError = "***** ERROR:SetLastUpdateInstalledCU:" & ex.Message
            AddToLog(mstrError)
            SetLastUpdateInstalledCU = False
        End Try
    End Function

#End Region

End Class

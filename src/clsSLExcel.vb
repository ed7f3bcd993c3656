' Drives one Excel instance through COM interop to build, reopen, fill, format and chart
' workbooks, and to lay out pivot tables over their data. The usual order is: set strPathFile,
' which also sets gstrPathFile. CreateSpreadsheet then makes a workbook with Control, Data and
' Report sheets, saves it and quits Excel, and OpenSpreadsheet reopens that file and adds the
' named cell styles. Cell, format and chart methods work on mapp.ActiveSheet or on sheets cached
' in mws by index, turning column numbers into letters through the striExcelCol lookup table.
' PTCreate builds a pivot table and cache, which PTUpdate, the vendor-deal variants and PCCreate
' then arrange using the field-name slots set through the indexed properties. Most methods catch
' errors and leave the message in strError instead of throwing, and WBClose, WBHide or AppExit end
' the session.
Imports Microsoft.Office.Interop

Public Class clsSLExcel
    'Controls all inputs and things from the base app
#Region "Properties"
    ''' <summary>
    ''' The one Excel instance every method shares. AppCheckXLVersion, StartExcel, StopExcel and
    ''' WBOpen create it when it is Nothing. StopExcel and WBClose set it back to Nothing after
    ''' quitting, so the next of those calls starts a new instance.
    ''' </summary>
    Private WithEvents mapp As Excel.Application

    ''' <summary>
    ''' Workbook made by StartExcel or opened by WBOpen. StopExcel saves it to gstrPathFile, WSRange
    ''' adds names to it, and WSOpen(Integer) reads its sheet count.
    ''' </summary>
    Private mwb As Excel.Workbook 'uses this for various sheets etc
    ''' <summary>
    ''' Worksheets held by their 1-based sheet index in slots 0 to 40. Both WSOpen overloads and
    ''' WSAdd fill it, and PTCreate and PCCreate read it, so a sheet must be opened or added before
    ''' it can be a pivot source or destination.
    ''' </summary>
    Private mws(40) As Excel.Worksheet 'uses this for various sheets etc
    ''' <summary>
    ''' Named styles StyleH, StyleC, StyleR and StyleBold. OpenSpreadsheet adds each to the active
    ''' workbook only while its field is still Nothing, so only the first workbook opened through
    ''' this instance gets them added. WSValue and the CRa methods apply them by name.
    ''' </summary>
    Private styleH As Excel.Style
    Private styleC As Excel.Style
    Private styleR As Excel.Style
    Private styleBold As Excel.Style

    'PivotTable global
    Private mPTCache As Excel.PivotCache
    ''' <summary>
    ''' Pivot cache and table from the latest PTCreate call. PTUpdate and the vendor-deal methods
    ''' rearrange mPT, and PCCreate builds a further table from mPTCache.
    ''' </summary>
    Private mPT As Excel.PivotTable
    ''' <summary>
    ''' Win32 WM_QUIT message number, posted to Excel's main window by AppExit.
    ''' </summary>
    Private Const WM_QUIT = 18

    ''' <summary>
    ''' ANSI PostMessage from user32, declared with Integer handle and parameters to match
    ''' Application.Hwnd. It queues the message and returns without waiting for it to be handled.
    ''' </summary>
    Public Declare Function PostMessage Lib "user32" Alias "PostMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer

    ''' <summary>
    ''' Page-field slots 0 to 5. Each slot holds the field name, plus, for PCCreate, the sheet
    ''' index, row and column (as text) of the cell whose value becomes that field's selected page.
    ''' </summary>
    Private mstrPageField(5) As String
    Private mstrPageFieldSheet(5) As String
    Private mstrPageFieldRow(5) As String
    Private mstrPageFieldCol(5) As String
    Private mstrSelectedPage As String
    ''' <summary>
    ''' Column and row field slots 0 to 5 read by PTUpdate; an empty or unset slot is passed over.
    ''' </summary>
    Private mstrColField(5) As String
    Private mstrRowField(5) As String
    ''' <summary>
    ''' Data-field slots 0 to 15 kept in parallel and read by PTUpdate at the same slot index: field
    ''' name, calculation, and number format. The calculation is Avg, Cnt, Min or Max, and anything
    ''' else sums.
    ''' </summary>
    Private mstrDataField(15) As String
    Private mstrDataFieldCalc(15) As String
    Private mstrDataFieldFormat(15) As String

    ''' <summary>
    ''' Last error message. Methods write it only on failure and none of them clears it, so a
    ''' message from an earlier failure can remain after later calls succeed.
    ''' </summary>
    Private mstrError As String = ""
    Private mstrPathFile As String = ""
    ''' <summary>
    ''' Path of the workbook file. Reading it with nothing set gives Default.xlsx in the temp folder
    ''' taken from objSLRegistry.
    ''' </summary>
    Public Property strPathFile() As String
        Get
            ' The fallback is stored in mstrPathFile only, not in gstrPathFile, so
            ' CopySpreadsheet, OpenSpreadsheet and StopExcel see a path only after the setter has
            ' run.
            If mstrPathFile.Trim.Length = 0 Then mstrPathFile = objSLRegistry.strSLAppTempPath & "\Default.xlsx"
            Return mstrPathFile
        End Get
        Set(ByVal value As String)
            mstrPathFile = value
            gstrPathFile = value
        End Set
    End Property

    'Page field is the selected cost type (TD,Media, Markup etc)
    '(call it the "type")
    Default Public Property strPageField(ByVal pindex As Integer) As String
        Get
            ' Default indexed property, so obj(i) reads or writes page-field slot i; an index
            ' outside 0 to 5 throws IndexOutOfRangeException.
            Return mstrPageField(pindex)
        End Get
        Set(ByVal value As String)
            mstrPageField(pindex) = value
        End Set
    End Property
    ''' <summary>
    ''' Sheet index for page slot i, kept as text and converted to an Integer when PCCreate passes
    ''' it to getWSValue.
    ''' </summary>
    Public Property strPageFieldSheet(ByVal pindex As Integer) As String
        Get
            Return mstrPageFieldSheet(pindex)
        End Get
        Set(ByVal value As String)
            mstrPageFieldSheet(pindex) = value
        End Set
    End Property
    Public Property strPageFieldRow(ByVal pindex As Integer) As String
        Get
            Return mstrPageFieldRow(pindex)
        End Get
        Set(ByVal value As String)
            mstrPageFieldRow(pindex) = value
        End Set
    End Property
    Public Property strPageFieldCol(ByVal pindex As Integer) As String
        Get
            Return mstrPageFieldCol(pindex)
        End Get
        Set(ByVal value As String)
            mstrPageFieldCol(pindex) = value
        End Set
    End Property
    Public Property strSelectedPage() As String
        Get
            Return mstrSelectedPage
        End Get
        Set(ByVal value As String)
            mstrSelectedPage = value
        End Set
    End Property
    Public Property strColField(ByVal pindex As Integer) As String
        Get
            Return mstrColField(pindex)
        End Get
        Set(ByVal value As String)
            mstrColField(pindex) = value
        End Set
    End Property
    Public Property strRowField(ByVal pindex As Integer) As String
        Get
            Return mstrRowField(pindex)
        End Get
        Set(ByVal value As String)
            mstrRowField(pindex) = value
        End Set
    End Property
    Public Property strDataField(ByVal pindex As Integer) As String
        Get
            Return mstrDataField(pindex)
        End Get
        Set(ByVal value As String)
            mstrDataField(pindex) = value
        End Set
    End Property
    Public Property strDataFieldCalc(ByVal pindex As Integer) As String
        Get
            Return mstrDataFieldCalc(pindex)
        End Get
        Set(ByVal value As String)
            mstrDataFieldCalc(pindex) = value
        End Set
    End Property
    Public Property strDataFieldFormat(ByVal pindex As Integer) As String
        Get
            Return mstrDataFieldFormat(pindex)
        End Get
        Set(ByVal value As String)
            mstrDataFieldFormat(pindex) = value
        End Set
    End Property

    ''' <summary>
    ''' Public read-only wrappers over the private column converters below.
    ''' </summary>
    Public ReadOnly Property strExcelColRow(ByVal pstrRow As String, ByVal pstrcol As String) As String
        Get
            Return striExcelColRow(pstrRow, pstrcol)
        End Get
    End Property
    Public ReadOnly Property strExcelCol(ByVal pstrcol As String) As String
        Get
            Return striExcelCol(pstrcol)
        End Get
    End Property
    Public ReadOnly Property intExcelCol(ByVal pstrcol As String) As Integer
        Get
            Return intiExcelCol(pstrcol)
        End Get
    End Property

    ''' <summary>
    ''' Turns a row and a 1-based column number into an absolute address; for example, row 5 and
    ''' column 28 give $AB$5. Column text goes through Val, so non-numeric text counts as column 0.
    ''' </summary>
    Private Function striExcelColRow(ByVal pstrRow As String, ByVal pstrcol As String) As String
        ' Lookup table: index 0 is a pad so single letters sit at 1 to 26. Two-letter names AA to
        ' JZ follow in two-character steps from index 27, covering columns up to 286.
        Dim strvalues As String = "AABCDEFGHIJKLMNOPQRSTUVWXYZ"
        Dim intval As Integer = Val(pstrcol), strvalue As String

        Try

            strvalues = strvalues & "AAABACADAEAFAGAHAIAJAKALAMANAOAPAQARASATAUAVAWAXAYAZ"
            strvalues = strvalues & "BABBBCBDBEBFBGBHBIBJBKBLBMBNBOBPBQBRBSBTBUBVBWBXBYBZ"
            strvalues = strvalues & "CACBCCCDCECFCGCHCICJCKCLCMCNCOCPCQCRCSCTCUCVCWCXCYCZ"
            strvalues = strvalues & "DADBDCDDDEDFDGDHDIDJDKDLDMDNDODPDQDRDSDTDUDVDWDXDYDZ"
            strvalues = strvalues & "EAEBECEDEEEFEGEHEIEJEKELEMENEOEPEQERESETEUEVEWEXEYEZ"
            strvalues = strvalues & "FAFBFCFDFEFFFGFHFIFJFKFLFMFNFOFPFQFRFSFTFUFVFWFXFYFZ"
            strvalues = strvalues & "GAGBGCGDGEGFGGGHGIGJGKGLGMGNGOGPGQGRGSGTGUGVGWGXGYGZ"
            strvalues = strvalues & "HAHBHCHDHEHFHGHHHIHJHKHLHMHNHOHPHQHRHSHTHUHVHWHXHYHZ"
            strvalues = strvalues & "IAIBICIDIEIFIGIHIIIJIKILIMINIOIPIQIRISITIUIVIWIXIYIZ"
            strvalues = strvalues & "JAJBJCJDJEJFJGJHJIJJJKJLJMJNJOJPJQJRJSJTJUJVJWJXJYJZ"

            ' Columns 0 to 26 take one character; column 0 lands on the pad and so also yields A.
            If intval <= 26 Then
                strvalue = "$" & strvalues.Substring(intval, 1) & "$" & pstrRow
            Else
                ' Maps column n to index 27 + 2*(n - 27). Column 27 gives index 27 (AA), 28 gives
                ' 29 (AB) and 286 gives 545 (JZ); past 286 the Substring runs off the table and
                ' the handler answers.
                intval = intval + (intval - 27)
                strvalue = "$" & strvalues.Substring(intval, 2) & "$" & pstrRow
            End If
            Return strvalue
        Catch ex As Exception
            ' Reached for negative or too-large columns; the caller gets A1 whatever row was asked
            ' for.
            Return "A1"
        End Try
    End Function
    ''' <summary>
    ''' Same table and arithmetic as striExcelColRow but returns only the letters, for example 3
    ''' gives C and 53 gives BA. Out-of-range input gives A.
    ''' </summary>
    Private Function striExcelCol(ByVal pstrcol As String) As String
        Dim strvalues As String = "AABCDEFGHIJKLMNOPQRSTUVWXYZ"
        Dim intval As Integer = Val(pstrcol), strvalue As String

        Try

            strvalues = strvalues & "AAABACADAEAFAGAHAIAJAKALAMANAOAPAQARASATAUAVAWAXAYAZ"
            strvalues = strvalues & "BABBBCBDBEBFBGBHBIBJBKBLBMBNBOBPBQBRBSBTBUBVBWBXBYBZ"
            strvalues = strvalues & "CACBCCCDCECFCGCHCICJCKCLCMCNCOCPCQCRCSCTCUCVCWCXCYCZ"
            strvalues = strvalues & "DADBDCDDDEDFDGDHDIDJDKDLDMDNDODPDQDRDSDTDUDVDWDXDYDZ"
            strvalues = strvalues & "EAEBECEDEEEFEGEHEIEJEKELEMENEOEPEQERESETEUEVEWEXEYEZ"
            strvalues = strvalues & "FAFBFCFDFEFFFGFHFIFJFKFLFMFNFOFPFQFRFSFTFUFVFWFXFYFZ"
            strvalues = strvalues & "GAGBGCGDGEGFGGGHGIGJGKGLGMGNGOGPGQGRGSGTGUGVGWGXGYGZ"
            strvalues = strvalues & "HAHBHCHDHEHFHGHHHIHJHKHLHMHNHOHPHQHRHSHTHUHVHWHXHYHZ"
            strvalues = strvalues & "IAIBICIDIEIFIGIHIIIJIKILIMINIOIPIQIRISITIUIVIWIXIYIZ"
            strvalues = strvalues & "JAJBJCJDJEJFJGJHJIJJJKJLJMJNJOJPJQJRJSJTJUJVJWJXJYJZ"

            If intval <= 26 Then
                strvalue = strvalues.Substring(intval, 1)
            Else
                intval = intval + (intval - 27)
                strvalue = strvalues.Substring(intval, 2)
            End If
            Return strvalue
        Catch ex As Exception
            Return "A"
        End Try
    End Function
    ''' <summary>
    ''' Reverse lookup for one uppercase letter only. It scans the 27-character table from index 1,
    ''' so A gives 1 and C gives 3.
    ''' </summary>
    Private Function intiExcelCol(ByVal pstrcol As String) As Integer
        Dim strvalues As String = "AABCDEFGHIJKLMNOPQRSTUVWXYZ"
        Dim intval As Integer = 0
        Try
            For intval = 1 To strvalues.Length
                ' Compares the whole input with a single character, so lowercase or two-letter
                ' names never match. The loop then reaches index 27, which is past the end of the
                ' table, and the handler returns 1.
                If pstrcol = strvalues(intval) Then
                    Exit For
                End If
            Next
            Return intval
        Catch ex As Exception
            Return 1
        End Try
    End Function

    Public Property strError() As String
        Get
            Return mstrError
        End Get
        Set(ByVal value As String)
            mstrError = value
        End Set
    End Property
#End Region

#Region "Methods"
    ''' <summary>
    ''' Copies a template workbook to gstrPathFile and opens the copy through OpenSpreadsheet.
    ''' Returns False with strError set on any failure.
    ''' </summary>
    Public Function CopySpreadsheet(ByVal pstrPathFileToCopy As String) As Boolean
        Try
            If IO.File.Exists(pstrPathFileToCopy) Then
                Try
                    ' This File.Copy overload does not overwrite, so an existing target file
                    ' throws and ends up as the Could not copy source message.
                    IO.File.Copy(pstrPathFileToCopy, gstrPathFile)
                    ' Runs inside the inner Try, so errors raised while opening are also reported
                    ' as a copy failure.
                    If OpenSpreadsheet() = False Then
                        mstrError = "Copied but couldn't open. "
                        Return False
                    End If
                    Return True
                Catch ex As Exception
                    mstrError = "Could not copy source. " & ex.Message
                    Return False
                End Try
            Else
                mstrError = "File doesn't exist, cannot copy it."
                Return False
            End If
        Catch ex1 As Runtime.InteropServices.COMException
            mapp.Interactive = True
            Me.strError = "Excel Error: " & ex1.Source & "  " & Hex(ex1.ErrorCode) & " " & ex1.Message
            'Do Excel error stuff
            Return False
        Catch ex2 As Exception
            mapp.Interactive = True
            Me.strError = "Net Error: " & ex2.Source & " " & ex2.Message
            'Do Visual Basic error stuff
            Return False
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Creates a new file at gstrPathFile in this order: version check, start Excel with a new
    ''' workbook, make or rename sheets 1 to 3 as Control, Data and Report, then save and quit. The
    ''' caller reopens the file with OpenSpreadsheet before writing to it.
    ''' </summary>
    Public Function CreateSpreadsheet() As Boolean
        Try
            ' Each step's own error text is folded into the thrown message, which the generic
            ' handler copies into strError.
            If AppCheckXLVersion() = False Then Throw New Exception("Version conflict: " & mstrError)
            If StartExcel() = False Then Throw New Exception("Excel Start: " & mstrError)
            ' User input to Excel is blocked while the sheets are set up, and restored before
            ' saving.
            mapp.Interactive = False
            If WSOpen(1, "Control") = False Then Throw New Exception("WSOpen1: " & mstrError)
            If WSOpen(2, "Data") = False Then Throw New Exception("WSOpen2: " & mstrError)
            If WSOpen(3, "Report") = False Then Throw New Exception("WSOpen3: " & mstrError)
            mapp.Interactive = True
            ' StopExcel quits Excel and sets mapp to Nothing, so any later sheet method needs
            ' OpenSpreadsheet first.
            If StopExcel() = False Then Throw New Exception("Excel Stop: " & mstrError)
            Return True
        Catch ex1 As Runtime.InteropServices.COMException
            mapp.Interactive = True
            Me.strError = "Excel Error: " & ex1.Source & "  " & Hex(ex1.ErrorCode) & " " & ex1.Message
            'Do Excel error stuff
            Return False
        Catch ex2 As Exception
            mapp.Interactive = True
            Me.strError = "Net Error: " & ex2.Source & " " & ex2.Message
            'Do Visual Basic error stuff
            Return False
        Finally
        End Try

        Return True
    End Function
    ''' <summary>
    ''' Same sequence as CreateSpreadsheet but sets up only sheet 1 as Control; any other sheets the
    ''' new workbook has keep their default names.
    ''' </summary>
    Public Function CreateSpreadsheetNoTabs() As Boolean
        Try
            If AppCheckXLVersion() = False Then Throw New Exception("Version conflict: " & mstrError)
            If StartExcel() = False Then Throw New Exception("Excel Start: " & mstrError)
            mapp.Interactive = False
            If WSOpen(1, "Control") = False Then Throw New Exception("WSOpen1: " & mstrError)

            mapp.Interactive = True
            If StopExcel() = False Then Throw New Exception("Excel Stop: " & mstrError)
            Return True
        Catch ex1 As Runtime.InteropServices.COMException
            mapp.Interactive = True
            Me.strError = "Excel Error: " & ex1.Source & "  " & Hex(ex1.ErrorCode) & " " & ex1.Message
            'Do Excel error stuff
            Return False
        Catch ex2 As Exception
            mapp.Interactive = True
            Me.strError = "Net Error: " & ex2.Source & " " & ex2.Message
            'Do Visual Basic error stuff
            Return False
        Finally
        End Try

        Return True
    End Function
    ''' <summary>
    ''' Opens gstrPathFile, adds the four named styles that the formatting methods apply by name,
    ''' then turns off overwrite and alert prompts and saves. Afterwards the opened workbook is
    ''' active, which every ActiveSheet-based method depends on.
    ''' </summary>
    Public Function OpenSpreadsheet() As Boolean
        Try

            If WBOpen(gstrPathFile) = False Then Throw New Exception("WB Open: " & mstrError)

            ' Colors go through ColorTranslator.ToOle because Excel takes an OLE color number
            ' rather than a .NET Color.
            If styleH Is Nothing Then
                styleH = mapp.ActiveWorkbook.Styles.Add("StyleH")
                styleH.Font.Name = "Arial"
                styleH.Font.Size = 10
                styleH.Font.Color = ColorTranslator.ToOle(Color.Black)
                styleH.Font.Bold = True
            End If
            If styleC Is Nothing Then
                styleC = mapp.ActiveWorkbook.Styles.Add("StyleC")
                styleC.Font.Name = "Arial"
                styleC.Font.Size = 10
                styleC.Font.Color = ColorTranslator.ToOle(Color.Black)
                ' StyleC is the only style with a fill: solid gray behind bold black text.
                styleC.Interior.Color = ColorTranslator.ToOle(Color.Gray)
                styleC.Interior.Pattern = Excel.XlPattern.xlPatternSolid
                styleC.Font.Bold = True
            End If
            If styleR Is Nothing Then
                styleR = mapp.ActiveWorkbook.Styles.Add("StyleR")
                styleR.Font.Name = "Arial"
                styleR.Font.Size = 10
                styleR.Font.Color = ColorTranslator.ToOle(Color.Black)
            End If
            If styleBold Is Nothing Then
                styleBold = mapp.ActiveWorkbook.Styles.Add("StyleBold")
                styleBold.Font.Name = "Arial"
                styleBold.Font.Size = 10
                styleBold.Font.Bold = True
            End If

            ' With alerts off, later saves, overwrites and sheet deletions through WSDelete go
            ' ahead without prompts.
            mapp.AlertBeforeOverwriting = False
            mapp.DisplayAlerts = False
            mapp.SaveWorkspace()
            mapp.Save()
        Catch ex1 As Runtime.InteropServices.COMException
            mapp.Interactive = True
            Me.strError = "Excel Error: " & ex1.Source & "  " & Hex(ex1.ErrorCode) & " " & ex1.Message
            'Do Excel error stuff
            Return True
        Catch ex2 As Exception
            mapp.Interactive = True
            Me.strError = "Net Error: " & ex2.Source & " " & ex2.Message
            'Do Visual Basic error stuff
            Return False
        End Try

        Return True
    End Function
    ''' <summary>
    ''' Makes the named sheet available in mws. An existing sheet is stored under its own index;
    ''' otherwise WSAdd appends a new sheet with that name.
    ''' </summary>
    Public Sub WSOpen(ByVal pstrname As String)
        'opens an existing or an available worksheet
        Dim intSheet, intSheetCount As Integer
        Dim ok As Boolean = False

        'first look for the name given as an existing worksheet
        Try
            intSheetCount = mapp.Worksheets.Count
            For intSheet = 1 To intSheetCount
                ' Stops at the first match. The sheet is not selected, so ActiveSheet methods
                ' still act on whichever sheet was active.
                If mapp.Worksheets(intSheet).Name = pstrname Then
                    mws(intSheet) = mapp.Worksheets(intSheet)
                    ok = True
                    Exit For
                End If
            Next
        Catch ex As Exception
            ' Rethrows with only the message, so the caller loses the original exception type and
            ' stack.
            Throw New Exception(ex.Message)
        End Try
        'next look for an available worksheet
        If ok = False Then
            ' Reached only when no sheet matched; WSAdd records its own failures in strError and
            ' does not throw.
            WSAdd(pstrname)

        End If
    End Sub
    ''' <summary>
    ''' Landscape, scaled to one page wide by up to 100 pages tall; errors are ignored.
    ''' </summary>
    Public Sub WSPageSetup()
        'sets the page setup differently for each worksheet
        Try
            mapp.ActiveSheet.pageSetup.Orientation = Excel.XlPageOrientation.xlLandscape
            ' Zoom must be False for Excel to use the FitToPages settings that follow.
            mapp.ActiveSheet.PageSetup.Zoom = False
            mapp.ActiveSheet.PageSetup.FitToPagesWide = 1
            mapp.ActiveSheet.PageSetup.FitToPagesTall = 100
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Adds a data bar conditional format over the given address; a bad address is ignored.
    ''' </summary>
    Public Sub WSFormat(ByVal pstrRC As String)
        'formats the cells as databar
        Try
            mapp.ActiveSheet.Range(pstrRC).FormatConditions.AddDatabar()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Applies an Excel number format string such as #,##0.00 to any address.
    ''' </summary>
    Public Sub WSFormat(ByVal pstrRC As String, ByVal pstrFormat As String)
        'formats column as defined in pstrformat
        Try
            mapp.ActiveSheet.Range(pstrRC).NumberFormat = pstrFormat
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Whole-column variant: column 3 becomes C:C before the format is applied.
    ''' </summary>
    Public Sub WSFormatCol(ByVal pintCol As Integer, ByVal pstrFormat As String)
        'formats column as defined in pstrformat
        Try
            Dim strRC As String = striExcelCol(pintCol)
            mapp.ActiveSheet.Range(strRC & ":" & strRC).NumberFormat = pstrFormat
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' NONE leaves alignment as is, and CENTER and RIGHT map to their helpers. Any other text,
    ''' including an empty one, left-aligns; all three helpers also center vertically.
    ''' </summary>
    Public Sub WSFormatColAlign(ByVal pintCol As Integer, ByVal pstrAlign As String)
        Try
            Dim strRC As String = striExcelCol(pintCol)
            Select Case pstrAlign
                Case "NONE"
                Case "CENTER"
                    WSCenterAlign(strRC & ":" & strRC)
                Case "RIGHT"
                    WSRightAlign(strRC & ":" & strRC)
                Case Else
                    WSLeftAlign(strRC & ":" & strRC)
            End Select
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Portrait at a fixed 60 percent zoom.
    ''' </summary>
    Public Sub WSPageSetupP()
        'sets the page setup differently for each worksheet
        Try
            mapp.ActiveSheet.pageSetup.Orientation = Excel.XlPageOrientation.xlPortrait
            mapp.ActiveSheet.PageSetup.Zoom = 60
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Portrait with the caller's zoom, gridline printing, and left and right margins given in
    ''' points (72 per inch).
    ''' </summary>
    Public Sub WSPageSetupP(ByVal pintZoom As Integer, ByVal pblnGridLines As Boolean, ByVal psngLM As Single, ByVal psngRM As Single)
        'sets the page setup differently for each worksheet
        Try
            mapp.ActiveSheet.pageSetup.Orientation = Excel.XlPageOrientation.xlPortrait
            mapp.ActiveSheet.PageSetup.Zoom = pintZoom
            mapp.ActiveSheet.PageSetup.PrintGridLines = pblnGridLines
            mapp.ActiveSheet.PageSetup.FitToPagesWide = 1
            mapp.ActiveSheet.PageSetup.LeftMargin = psngLM 'in points
            mapp.ActiveSheet.pagesetup.RightMargin = psngRM 'in points
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Zoom in percent, for example 80; errors are ignored.
    ''' </summary>
    Public Sub WSPageSetupZoom(ByVal pintZoom As Integer)
        'sets the Zoom level in percent IM28
        Try
            mapp.ActiveSheet.PageSetup.Zoom = pintZoom
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Expects an A1-style row reference such as $1:$3, which repeats those rows at the top of each
    ''' printed page.
    ''' </summary>
    Public Sub WSPageSetupTitleRows(ByVal pstrTitleRows As String)
        Try
            mapp.ActiveSheet.PageSetup.PrintTitleRows = pstrTitleRows
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Margins come in inches and are stored in points, for example 0.5 inch becomes 36 points.
    ''' </summary>
    Public Sub WSPageSetupMargin(ByVal psngLeft As Single, ByVal psngRight As Single, ByVal psngTop As Single, ByVal psngBottom As Single)
        'sets the page setup differently for the selected cost type tab
        'this sets the margin in inches
        Try
            mapp.ActiveSheet.pageSetup.LeftMargin = psngLeft * 72
            mapp.ActiveSheet.PageSetup.RightMargin = psngRight * 72
            mapp.ActiveSheet.PageSetup.TopMargin = psngTop * 72
            mapp.ActiveSheet.PageSetup.BottomMargin = psngBottom * 72
            Try
                ' Header and footer changes have their own handler, so a failure there keeps the
                ' margins already set.
                mapp.ActiveSheet.PageSetup.Header = 0
                mapp.ActiveSheet.PageSetup.Footer = 0
            Catch ex2 As Exception
            End Try
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Writes to the active sheet. The address can be a single cell or a range, and an invalid
    ''' address throws to the caller.
    ''' </summary>
    Public Sub WSValue(ByVal pstrRC As String, ByVal pstrValue As String)
        'sets the value of the cell, as numeric
        mapp.ActiveSheet.Range(pstrRC).Value2 = pstrValue
    End Sub

    ''' <summary>
    ''' Replaces text inside cell contents within the range; the other Replace options take Excel's
    ''' defaults.
    ''' </summary>
    Public Sub WSReplace(ByVal pstrRC As String, ByVal pstrValueToFind As String, ByVal pstrNewValue As String)
        'does a find and replace
        mapp.ActiveSheet.Range(pstrRC).Replace(What:=pstrValueToFind, Replacement:=pstrNewValue)
    End Sub
    ''' <summary>
    ''' Writes the value, then tries the named style. An unknown style name is ignored and the value
    ''' stays written.
    ''' </summary>
    Public Sub WSValue(ByVal pstrRC As String, ByVal pstrValue As String, ByVal pstrStyle As String)
        Dim rngTarget As Excel.Range = mapp.ActiveSheet.Range(pstrRC)
        rngTarget.Value2 = pstrValue
        Try
            rngTarget.Style = pstrStyle
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Adds a number format to the above. The format is set outside the handler, so a bad format
    ''' string throws to the caller.
    ''' </summary>
    Public Sub WSValue(ByVal pstrRC As String, ByVal pstrValue As String, ByVal pstrStyle As String, ByVal pstrFormat As String)
        Dim rngTarget As Excel.Range = mapp.ActiveSheet.Range(pstrRC)
        rngTarget.Value2 = pstrValue
        Try
            rngTarget.Style = pstrStyle
        Catch ex As Exception
        End Try
        rngTarget.NumberFormat = pstrFormat
    End Sub
    ''' <summary>
    ''' Bold and underline are only switched on here, never off, and an empty format leaves the
    ''' existing one in place.
    ''' </summary>
    Public Sub WSValue(ByVal pstrRC As String, ByVal pstrValue As String, ByVal pstrStyle As String, ByVal pstrFormat As String, ByVal pblnBold As Boolean, ByVal pblnUnderline As Boolean)
        Dim rngTarget As Excel.Range = mapp.ActiveSheet.Range(pstrRC)
        rngTarget.Value2 = pstrValue
        Try
            rngTarget.Style = pstrStyle
        Catch ex As Exception
        End Try

        If pstrFormat <> "" Then rngTarget.NumberFormat = pstrFormat
        If pblnBold Then
            rngTarget.Font.Bold = pblnBold
        End If
        If pblnUnderline Then
            rngTarget.Font.Underline = pblnUnderline
        End If
    End Sub
    ''' <summary>
    ''' Font size is applied only when above zero, so 0 keeps the size from the style.
    ''' </summary>
    Public Sub WSValue(ByVal pstrRC As String, ByVal pstrValue As String, ByVal pstrStyle As String, ByVal pintSize As Integer)
        Dim rngTarget As Excel.Range = mapp.ActiveSheet.Range(pstrRC)
        rngTarget.Value2 = pstrValue
        Try
            rngTarget.Style = pstrStyle
        Catch ex As Exception
        End Try
        If pintSize > 0 Then
            rngTarget.Font.Size = pintSize
        End If


    End Sub

    ''' <summary>
    ''' Adds a workbook-level name, with pstrValue as the RefersTo text such as =Data!$A$1:$A$10.
    ''' The chart methods read names such as Categories and CategoryValues, which must exist in the
    ''' workbook.
    ''' </summary>
    Public Sub WSRange(ByVal pstrNm As String, ByVal pstrValue As String)
        mwb.Names.Add(pstrNm, pstrValue)
    End Sub
    ''' <summary>
    ''' An empty address does nothing.
    ''' </summary>
    Public Sub WSColAutofit(ByVal pstrRange As String)
        If pstrRange.Length > 0 Then
            mapp.ActiveSheet.Range(pstrRange).Columns.AutoFit()
        End If
    End Sub
    ''' <summary>
    ''' Both columns must be above zero. Equal numbers fit one column, for example 3 and 3 give C:C;
    ''' otherwise 2 and 5 give B:E.
    ''' </summary>
    Public Sub WSColAutofit(ByVal pintBegCol As Integer, ByVal pintEndCol As Integer)
        Dim strExcelCol2 As String = ""
        Dim strRange As String = ""
        If pintBegCol > 0 And pintEndCol > 0 Then
            If pintBegCol = pintEndCol Then
                Dim strExcelCol As String = Me.strExcelCol(pintBegCol)
                strExcelCol2 = strExcelCol
                strRange = strExcelCol & ":" & strExcelCol2
            Else
                Dim strExcelCol As String = Me.strExcelCol(pintBegCol)
                strExcelCol2 = Me.strExcelCol(pintEndCol)
                strRange = strExcelCol & ":" & strExcelCol2
            End If
            mapp.ActiveSheet.Range(strRange).Columns.AutoFit()
        End If
    End Sub
    ''' <summary>
    ''' Row height is in points; an empty address does nothing.
    ''' </summary>
    Public Sub WSRowHeight(ByVal pstrRange As String, ByVal pintWidth As Integer)
        If pstrRange.Length > 0 Then
            mapp.ActiveSheet.Range(pstrRange).RowHeight = pintWidth
        End If
    End Sub
    Public Sub WSRowHeightSNG(ByVal pstrRange As String, ByVal psngWidth As Single)
        If pstrRange.Length > 0 Then
            mapp.ActiveSheet.Range(pstrRange).RowHeight = psngWidth ' in points
        End If
    End Sub
    ''' <summary>
    ''' Column width is in Excel's character-width units, not points; an empty address does nothing.
    ''' </summary>
    Public Sub WSColWidth(ByVal pstrRange As String, ByVal pintWidth As Integer)
        If pstrRange.Length > 0 Then
            mapp.ActiveSheet.Range(pstrRange).ColumnWidth = pintWidth
        End If
    End Sub
    Public Sub WSColWidthSNG(ByVal pstrRange As String, ByVal psngWidth As Single)
        If pstrRange.Length > 0 Then
            mapp.ActiveSheet.Range(pstrRange).ColumnWidth = psngWidth
        End If
    End Sub

    ''' <summary>
    ''' Merges the range into one cell and turns on wrapping so long text shows across it.
    ''' </summary>
    Public Sub WSColMerge(ByVal pstrRange As String)
        If pstrRange.Length > 0 Then
            Dim rngTarget As Excel.Range = mapp.ActiveSheet.Range(pstrRange)
            rngTarget.MergeCells = True
            rngTarget.WrapText = True
        End If
    End Sub
    ''' <summary>
    ''' Reads one cell from the sheet at index pintSheet in the active workbook without selecting
    ''' it; the column may be a number or a single letter. An empty cell gives Nothing, which later
    ''' comparisons with empty text treat as equal. On error the result is empty text with strError
    ''' set.
    ''' </summary>
    Public Function getWSValue(ByVal pintSheet As Integer, ByVal pstrRow As String, ByVal pstrCol As String) As String
        Dim strValue, strRC As String
        strValue = ""
        strRC = ""
        Try

            ' A letter column goes through intiExcelCol, so only single letters A to Z are
            ' understood here.
            If IsNumeric(pstrCol) = False Then
                pstrCol = Me.intExcelCol(pstrCol).ToString
            End If
            Dim wsT As Excel.Worksheet = mapp.ActiveWorkbook.Sheets(pintSheet)

            strRC = Me.strExcelColRow(pstrRow, pstrCol)
            strValue = wsT.Range(strRC).Value
            Return strValue
        Catch ex As Exception
            mstrError = ex.Message
            Return strValue
        End Try
    End Function
    ''' <summary>
    ''' Returns a row number, as text, for the first cell in column pstrCol equal to pstrFind. It
    ''' searches from pintStartRow down, then from row 4 back to pintStartRow. In the first pass, a
    ''' numerically larger value or an empty cell stops it. In the second pass, a larger value or an
    ''' empty cell gives 0, and a search that matches nothing gives 4.
    ''' </summary>
    Public Function findWSValue(ByVal pstrFind As String, ByVal pintSheet As Integer, ByVal pstrCol As String, ByVal pintStartRow As Integer) As String
        'this assumes the sheet is sorted in ascending order
        'it find the value of the first cell that has the word or is greater than the word provided
        Dim strvalue As String = ""
        Dim strRange As String = ""
        Try
            Dim wsT As Excel.Worksheet = mapp.ActiveWorkbook.Sheets(pintSheet)
            ' pstrCol is passed to strExcelCol, so it must be a column number, for example 2 gives
            ' the range B:B.
            strRange = Me.strExcelCol(pstrCol) & ":" & Me.strExcelCol(pstrCol)

            ' Rows above 4 are never searched.
            If pintStartRow < 4 Then pintStartRow = 4
            ' Rows.Count of a whole-column range is the sheet's full row count, so the first pass
            ' relies on reaching a larger value or an empty cell to stop.
            For introws As Integer = pintStartRow To wsT.Range(strRange).Rows.Count
                strvalue = getWSValue(pintSheet, introws, pstrCol)
                If Val(strvalue) > Val(pstrFind) Then
                    Exit For
                ElseIf strvalue Is Nothing Then
                    Exit For
                ElseIf strvalue = Trim(pstrFind) Then
                    Return introws
                End If
            Next
            ' The second pass covers rows 4 to pintStartRow, including the start row again.
            For introws As Integer = 4 To pintStartRow
                strvalue = getWSValue(pintSheet, introws, pstrCol)
                If Val(strvalue) > Val(pstrFind) Then
                    Return 0
                ElseIf strvalue Is Nothing Then
                    Return 0
                ElseIf strvalue = Trim(pstrFind) Then
                    Return introws
                End If
            Next
            Return 4
        Catch ex As Exception
            mstrError = ex.Message
            ' On error, the last cell value read is returned instead of a row number.
            Return strvalue
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Adds a data bar over the range. The range is built before the handler, so a bad address
    ''' throws, while a failure adding the bar lands in strError.
    ''' </summary>
    Public Sub WSCondFormatCol(ByVal pstrCol As String, ByVal pstrValue1 As String, ByVal pstrValue2 As String)
        'formats the cells as databar
        Dim rngTarget As Excel.Range = mapp.ActiveSheet.Range(pstrCol)
        Try
            rngTarget.FormatConditions.AddDatabar()
        Catch ex As Exception
            mstrError = ex.Message
        End Try
    End Sub
    ''' <summary>
    ''' Ascending sort of the data range by one key column, treating the first row as a header that
    ''' stays in place.
    ''' </summary>
    Public Sub WSSort(ByVal pstrDataRange As String, ByVal pstrSortRange As String)
        Try
            Dim rngTarget As Excel.Range = mapp.ActiveSheet.Range(pstrDataRange)
            rngTarget.Sort(Key1:=mapp.ActiveSheet.range(pstrSortRange), Order1:=Excel.XlSortOrder.xlAscending, Header:=Excel.XlYesNoGuess.xlYes, Orientation:=Excel.XlSortOrientation.xlSortColumns)
        Catch ex As Exception
            mstrError = ex.Message
        End Try
    End Sub
    ''' <summary>
    ''' Three keys, all ascending, applied in order Key1, Key2, Key3.
    ''' </summary>
    Public Sub WSSort(ByVal pstrDataRange As String, ByVal pstrSort1Range As String, ByVal pstrSort2Range As String, ByVal pstrSort3Range As String)
        Try
            Dim rngTarget As Excel.Range = mapp.ActiveSheet.Range(pstrDataRange)
            rngTarget.Sort(Key1:=mapp.ActiveSheet.range(pstrSort1Range), Order1:=Excel.XlSortOrder.xlAscending, Key2:=mapp.ActiveSheet.range(pstrSort2Range), Order2:=Excel.XlSortOrder.xlAscending, Key3:=mapp.ActiveSheet.range(pstrSort3Range), Order3:=Excel.XlSortOrder.xlAscending, Header:=Excel.XlYesNoGuess.xlYes, Orientation:=Excel.XlSortOrientation.xlSortColumns)
        Catch ex As Exception
            mstrError = ex.Message
        End Try
    End Sub
    ''' <summary>
    ''' Same as the three-key WSSort, but every key is descending.
    ''' </summary>
    Public Sub WSSortDesc(ByVal pstrDataRange As String, ByVal pstrSort1Range As String, ByVal pstrSort2Range As String, ByVal pstrSort3Range As String)
        Try
            Dim rngTarget As Excel.Range = mapp.ActiveSheet.Range(pstrDataRange)
            rngTarget.Sort(Key1:=mapp.ActiveSheet.range(pstrSort1Range), Order1:=Excel.XlSortOrder.xlDescending, Key2:=mapp.ActiveSheet.range(pstrSort2Range), Order2:=Excel.XlSortOrder.xlDescending, Key3:=mapp.ActiveSheet.range(pstrSort3Range), Order3:=Excel.XlSortOrder.xlDescending, Header:=Excel.XlYesNoGuess.xlYes, Orientation:=Excel.XlSortOrientation.xlSortColumns)
        Catch ex As Exception
            mstrError = ex.Message
        End Try
    End Sub
    ''' <summary>
    ''' Draws only the outline around the range, in automatic color; inner cell borders are
    ''' untouched.
    ''' </summary>
    Public Sub WSBorder(ByVal pstrCR As String, Optional ByVal pintStyle As Excel.XlLineStyle = Excel.XlLineStyle.xlContinuous, Optional ByVal pintWeight As Excel.XlBorderWeight = Excel.XlBorderWeight.xlThin)
        Dim rngTarget As Excel.Range = mapp.ActiveSheet.Range(pstrCR)
        Try
            rngTarget.BorderAround(pintStyle, pintWeight, Excel.XlColorIndex.xlColorIndexAutomatic)
        Catch ex As Exception
            mstrError = ex.Message
        End Try
    End Sub
    ''' <summary>
    ''' Cell form: column 3 and row 7 become $C$7.
    ''' </summary>
    Public Sub WSBorderCR(ByVal pintCol As Integer, ByVal pintRow As Integer, Optional ByVal pintStyle As Excel.XlLineStyle = Excel.XlLineStyle.xlContinuous, Optional ByVal pintWeight As Excel.XlBorderWeight = Excel.XlBorderWeight.xlThin)
        Dim strRC As String = ""
        strRC = Me.strExcelColRow(pintRow.ToString, pintCol.ToString)
        Dim rngTarget As Excel.Range = mapp.ActiveSheet.Range(strRC)
        Try
            rngTarget.BorderAround(pintStyle, pintWeight, Excel.XlColorIndex.xlColorIndexAutomatic)
        Catch ex As Exception
            mstrError = ex.Message
        End Try
    End Sub
    ''' <summary>
    ''' Values 1 to 49 are treated as palette indexes, for example 6; 0, negatives and larger values
    ''' are written as an RGB color number, for example 65535. The defaults 2 and 1 give palette
    ''' white fill and black text.
    ''' </summary>
    Public Sub WSColor(ByVal pstrCR As String, Optional ByVal pintColor As Integer = 2, Optional ByVal pintFontColor As Integer = 1)
        Dim rngTarget As Excel.Range = mapp.ActiveSheet.Range(pstrCR)
        Try
            If pintColor > 0 And pintColor < 50 Then
                rngTarget.Interior.ColorIndex = pintColor
            Else
                rngTarget.Interior.Color = pintColor
            End If
            rngTarget.Font.ColorIndex = pintFontColor
        Catch ex As Exception
            mstrError = ex.Message
        End Try
    End Sub
    ''' <summary>
    ''' Same rule as WSColor for one cell given by column and row, with the colors passed as Double.
    ''' </summary>
    Public Sub WSColorCR(ByVal pintCol As Integer, ByVal pintRow As Integer, Optional ByVal pdblColor As Double = 2, Optional ByVal pdblFontColor As Double = 1)
        Dim strRC As String = ""
        strRC = Me.strExcelColRow(pintRow.ToString, pintCol.ToString)
        Dim rngTarget As Excel.Range = mapp.ActiveSheet.Range(strRC)
        Try
            If pdblColor > 0 And pdblColor < 50 Then
                rngTarget.Interior.ColorIndex = pdblColor
            Else
                rngTarget.Interior.Color = pdblColor
            End If
            rngTarget.Font.ColorIndex = pdblFontColor
        Catch ex As Exception
            mstrError = ex.Message
        End Try
    End Sub
    ''' <summary>
    ''' Right-aligns and also centers vertically; an empty address does nothing.
    ''' </summary>
    Public Sub WSRightAlign(ByVal pstrRange As String)
        If pstrRange.Length > 0 Then
            Dim rngTarget As Excel.Range = mapp.ActiveSheet.Range(pstrRange)
            rngTarget.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            rngTarget.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
        End If
    End Sub
    Public Sub WSLeftAlign(ByVal pstrRange As String)
        If pstrRange.Length > 0 Then
            Dim rngTarget As Excel.Range = mapp.ActiveSheet.Range(pstrRange)
            rngTarget.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            rngTarget.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
        End If
    End Sub
    Public Sub WSCenterAlign(ByVal pstrRange As String)
        If pstrRange.Length > 0 Then
            Dim rngTarget As Excel.Range = mapp.ActiveSheet.Range(pstrRange)
            rngTarget.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            rngTarget.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
        End If
    End Sub
    ''' <summary>
    ''' Writes a formula to one cell; pintAlign 1 aligns right, 3 centers, and any other value
    ''' aligns left. Bold applies StyleBold, which exists only after OpenSpreadsheet has added it,
    ''' and a missing style lands in strError.
    ''' </summary>
    Public Sub WSFormulaCRa(ByVal pintCol As Integer, ByVal pintRow As Integer, ByVal pstrValue As String, ByVal pintAlign As Integer, ByVal pblnBold As Boolean)
        Dim strRC As String = ""
        strRC = Me.strExcelColRow(pintRow.ToString, pintCol.ToString)
        Dim rngTarget As Excel.Range = mapp.ActiveSheet.Range(strRC)
        Try
            rngTarget.Formula = pstrValue
            Select Case pintAlign
                Case 1
                    WSRightAlign(strRC)
                Case 3
                    WSCenterAlign(strRC)
                Case Else
                    WSLeftAlign(strRC)
            End Select
            If pblnBold Then
                rngTarget.Style = "StyleBold"
            End If
        Catch ex As Exception
            mstrError = ex.Message
        End Try
    End Sub
    ''' <summary>
    ''' Formula without alignment or style. The address is built before the handler, so a bad
    ''' address throws.
    ''' </summary>
    Public Sub WSFormulaCR(ByVal pintCol As Integer, ByVal pintRow As Integer, ByVal pstrValue As String)
        Dim strRC As String = ""
        strRC = Me.strExcelColRow(pintRow.ToString, pintCol.ToString)
        Dim rngTarget As Excel.Range = mapp.ActiveSheet.Range(strRC)
        Try
            rngTarget.Formula = pstrValue
        Catch ex As Exception
            mstrError = ex.Message
        End Try
    End Sub
    ''' <summary>
    ''' Same alignment codes and bold rule as WSFormulaCRa, but writes through Value.
    ''' </summary>
    Public Sub WSValueCRa(ByVal pintCol As Integer, ByVal pintRow As Integer, ByVal pstrValue As String, ByVal pintAlign As Integer, ByVal pblnBold As Boolean)
        Dim strRC As String = ""
        strRC = Me.strExcelColRow(pintRow.ToString, pintCol.ToString)
        Dim rngTarget As Excel.Range = mapp.ActiveSheet.Range(strRC)
        Try
            rngTarget.Value = pstrValue
            Select Case pintAlign
                Case 1
                    WSRightAlign(strRC)
                Case 3
                    WSCenterAlign(strRC)
                Case Else
                    WSLeftAlign(strRC)
            End Select
            If pblnBold Then
                rngTarget.Style = "StyleBold"
            End If
        Catch ex As Exception
            mstrError = ex.Message
        End Try
    End Sub
    ''' <summary>
    ''' Plain value into one cell on the active sheet.
    ''' </summary>
    Public Sub WSValueCR(ByVal pintCol As Integer, ByVal pintRow As Integer, ByVal pstrValue As String)
        Dim strRC As String = ""
        strRC = Me.strExcelColRow(pintRow.ToString, pintCol.ToString)
        Dim rngTarget As Excel.Range = mapp.ActiveSheet.Range(strRC)
        Try
            rngTarget.Value = pstrValue
        Catch ex As Exception
            mstrError = ex.Message
        End Try
    End Sub
    ''' <summary>
    ''' Writes to the sheet at index pintTab without changing which sheet is active; an invalid tab
    ''' index throws before the handler.
    ''' </summary>
    Public Sub WSValueTCR(ByVal pintTab As Integer, ByVal pintCol As Integer, ByVal pintRow As Integer, ByVal pstrValue As String)
        Dim wsT As Excel.Worksheet = mapp.ActiveWorkbook.Sheets(pintTab)
        Dim strRC As String = ""
        strRC = Me.strExcelColRow(pintRow.ToString, pintCol.ToString)
        Dim rngTarget As Excel.Range = wsT.Range(strRC)
        Try
            rngTarget.Value = pstrValue
        Catch ex As Exception
            mstrError = ex.Message
        End Try
    End Sub
    ''' <summary>
    ''' Style failures are ignored; the value is already written.
    ''' </summary>
    Public Sub WSValueCR(ByVal pintCol As Integer, ByVal pintRow As Integer, ByVal pstrValue As String, ByVal pstrStyle As String)
        Dim strRC As String = ""
        strRC = Me.strExcelColRow(pintRow.ToString, pintCol.ToString)
        Dim rngTarget As Excel.Range = mapp.ActiveSheet.Range(strRC)
        rngTarget.Value2 = pstrValue
        Try
            rngTarget.Style = pstrStyle
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' The number format is applied outside the handler, so an invalid format throws to the caller.
    ''' </summary>
    Public Sub WSValueCR(ByVal pintCol As Integer, ByVal pintRow As Integer, ByVal pstrValue As String, ByVal pstrStyle As String, ByVal pstrFormat As String)
        Dim strRC As String = ""
        strRC = Me.strExcelColRow(pintRow.ToString, pintCol.ToString)
        Dim rngTarget As Excel.Range = mapp.ActiveSheet.Range(strRC)
        rngTarget.Value2 = pstrValue
        Try
            rngTarget.Style = pstrStyle
        Catch ex As Exception
        End Try
        rngTarget.NumberFormat = pstrFormat
    End Sub
    ''' <summary>
    ''' Fills the block between two cells with a palette color chosen by pintPage in groups of four:
    ''' 5 to 8 get index 38, 9 to 12 get 36, and so on. Pages 1 to 4, 37 to 40 and anything outside
    ''' 1 to 40 leave the fill unchanged. For example, page 14 with corners (2,3) and (6,9) colors
    ''' $B$3:$F$9 with index 35.
    ''' </summary>
    Public Sub WSChangeColor(ByVal pintPage As Integer, ByVal pintCol As Integer, ByVal pintRow As Integer, ByVal pintCol2 As Integer, ByVal pintRow2 As Integer)
        Dim strRC As String = ""
        strRC = Me.strExcelColRow(pintRow.ToString, pintCol.ToString)
        Dim strRC2 As String = ""
        strRC2 = Me.strExcelColRow(pintRow2.ToString, pintCol2.ToString)
        Select Case pintPage
            Case 1 To 4
            Case 5 To 8
                mapp.ActiveSheet.Range(strRC & ":" & strRC2).Interior.ColorIndex = 38
            Case 9 To 12
                mapp.ActiveSheet.Range(strRC & ":" & strRC2).Interior.ColorIndex = 36
            Case 13 To 16
                mapp.ActiveSheet.Range(strRC & ":" & strRC2).Interior.ColorIndex = 35
            Case 17 To 20
                mapp.ActiveSheet.Range(strRC & ":" & strRC2).Interior.ColorIndex = 19
            Case 21 To 24
                mapp.ActiveSheet.Range(strRC & ":" & strRC2).Interior.ColorIndex = 20
            Case 25 To 28
                mapp.ActiveSheet.Range(strRC & ":" & strRC2).Interior.ColorIndex = 15
            Case 29 To 32
                mapp.ActiveSheet.Range(strRC & ":" & strRC2).Interior.ColorIndex = 44
            Case 33 To 36
                mapp.ActiveSheet.Range(strRC & ":" & strRC2).Interior.ColorIndex = 24
            Case 37 To 40
        End Select
    End Sub
    ''' <summary>
    ''' Places an image over one cell, embedded rather than linked, as wide as the cell and
    ''' psngSpace points shorter than it.
    ''' </summary>
    Public Sub WSValueCRbarcode(ByVal pstrFilename As String, ByVal pintCol As Integer, ByVal pintRow As Integer, ByVal psngSpace As Single)
        Dim strRC As String = ""
        strRC = Me.strExcelColRow(pintRow.ToString, pintCol.ToString)
        Dim rngTarget As Excel.Range = mapp.ActiveSheet.Range(strRC)
        ' Loading and disposing the image first makes a missing or unreadable file throw here,
        ' before any shape is added, without leaving the file held open.
        Image.FromFile(pstrFilename).Dispose()
        mapp.ActiveSheet.Shapes.AddPicture(pstrFilename, False, True, rngTarget.Left, rngTarget.Top, rngTarget.Width, rngTarget.Height - psngSpace)
    End Sub
    ''' <summary>
    ''' Logo placed psngYPos points below the cell top, cell-wide, with height psngHeight minus
    ''' psngSpace.
    ''' </summary>
    Public Sub WSValueCRlogo(ByVal pstrFilename As String, ByVal pintCol As Integer, ByVal pintRow As Integer, ByVal psngYPos As Single, ByVal psngHeight As Single, ByVal psngSpace As Single)
        Dim strRC As String = ""
        strRC = Me.strExcelColRow(pintRow.ToString, pintCol.ToString)
        Dim rngTarget As Excel.Range = mapp.ActiveSheet.Range(strRC)
        Image.FromFile(pstrFilename).Dispose()
        mapp.ActiveSheet.Shapes.AddPicture(pstrFilename, False, True, rngTarget.Left, rngTarget.Top + psngYPos, rngTarget.Width, psngHeight - psngSpace)
    End Sub
    Public Sub WSValueCRlogo(ByVal pstrFilename As String, ByVal pintCol As Integer, ByVal pintRow As Integer, ByVal psngXPos As Single, ByVal psngYPos As Single, ByVal psngHeight As Single, ByVal psngSpace As Single, ByVal psngWidth As Single)
        Dim strRC As String = ""
        strRC = Me.strExcelColRow(pintRow.ToString, pintCol.ToString)
        Dim rngTarget As Excel.Range = mapp.ActiveSheet.Range(strRC)
        Image.FromFile(pstrFilename).Dispose()
        ' A width of 0 means use the cell's width.
        If psngWidth = 0 Then
            psngWidth = rngTarget.Width
        End If
        mapp.ActiveSheet.Shapes.AddPicture(pstrFilename, False, True, rngTarget.Left + psngXPos, rngTarget.Top + psngYPos, psngWidth, psngHeight - psngSpace)
    End Sub
    ''' <summary>
    ''' Adds a chart on the active sheet from the given range. PIE gives a 3-D pie and any other
    ''' type gives a line chart.
    ''' </summary>
    Public Sub WSChart(ByVal pstrSource As String, ByVal pstrType As String)
        Try
            Dim rngTarget As Excel.Range = mapp.ActiveSheet.Range(pstrSource)
            Dim xlChart As Excel.Chart
            xlChart = CType(mapp.ActiveSheet, Excel.Worksheet).Shapes.AddChart().Chart
            xlChart.SetSourceData(rngTarget)
            Select Case pstrType
                Case "PIE"
                    xlChart.ChartType = Excel.XlChartType.xl3DPie
                Case Else
                    xlChart.ChartType = Excel.XlChartType.xlLine
            End Select
        Catch ex As Exception
            mstrError = ex.Message
        End Try
    End Sub
    ''' <summary>
    ''' Replaces the chart on the active sheet with a 3-D pie whose single series reads the names
    ''' Categories and CategoryValues on sheet YTD.
    ''' </summary>
    Public Sub WSChartPie(ByVal pstrSource As String, ByVal pstrType As String)
        Try
            Dim ws As Excel.Worksheet = mapp.ActiveSheet
            Dim xlSeries As Excel.Series
            ' Removes the active chart, or else the one named Chart 1. If neither exists, the
            ' error is only recorded and a new chart is still added.
            Try
                Dim xlChart As Excel.Chart = mapp.ActiveChart
                If xlChart Is Nothing Then
                    xlChart = ws.ChartObjects("Chart 1").Chart
                End If
                xlChart.Delete()
            Catch ex As Exception
                mstrError = ex.Message
            End Try
            With ws.Shapes.AddChart().Chart
                .ChartType = Excel.XlChartType.xl3DPie
                .SeriesCollection.newseries()
                xlSeries = .SeriesCollection(1)
                xlSeries.Name = "YTD Category Sales"
                Try
                    ' Labels and values are set in separate handlers, so a missing name fails
                    ' alone and leaves the other in place.
                    xlSeries.XValues = "='YTD'!Categories"
                Catch ex As Exception
                    mstrError = ex.Message
                End Try
                Try
                    xlSeries.Values = "='YTD'!CategoryValues"
                Catch ex As Exception
                    mstrError = ex.Message
                End Try
            End With
        Catch ex As Exception
            mstrError = ex.Message
        End Try
    End Sub
    ''' <summary>
    ''' Adds a line chart with twelve series P1 to P12, each reading the name PnCatValues on sheet
    ''' Pn. A missing sheet or name stops at that series through the outer handler, leaving a partly
    ''' built chart.
    ''' </summary>
    Public Sub WSChartLine(ByVal pstrSource As String, ByVal pstrType As String)
        Try
            With CType(mapp.ActiveSheet, Excel.Worksheet).Shapes.AddChart().Chart
                .ChartType = Excel.XlChartType.xlLine
                .SeriesCollection.newseries()
                Dim xlSeries1 As Excel.Series = .SeriesCollection(1)
                xlSeries1.Name = "P1"
                xlSeries1.Values = "='P1'!P1CatValues"
                .SeriesCollection.newseries()
                Dim xlSeries2 As Excel.Series = .SeriesCollection(2)
                xlSeries2.Name = "P2"
                xlSeries2.Values = "='P2'!P2CatValues"
                .SeriesCollection.newseries()
                Dim xlSeries3 As Excel.Series = .SeriesCollection(3)
                xlSeries3.Name = "P3"
                xlSeries3.Values = "='P3'!P3CatValues"
                .SeriesCollection.newseries()
                Dim xlSeries4 As Excel.Series = .SeriesCollection(4)
                xlSeries4.Name = "P4"
                xlSeries4.Values = "='P4'!P4CatValues"
                .SeriesCollection.newseries()
                Dim xlSeries5 As Excel.Series = .SeriesCollection(5)
                xlSeries5.Name = "P5"
                xlSeries5.Values = "='P5'!P5CatValues"
                .SeriesCollection.newseries()
                Dim xlSeries6 As Excel.Series = .SeriesCollection(6)
                xlSeries6.Name = "P6"
                xlSeries6.Values = "='P6'!P6CatValues"
                .SeriesCollection.newseries()
                Dim xlSeries7 As Excel.Series = .SeriesCollection(7)
                xlSeries7.Name = "P7"
                xlSeries7.Values = "='P7'!P7CatValues"
                .SeriesCollection.newseries()
                Dim xlSeries8 As Excel.Series = .SeriesCollection(8)
                xlSeries8.Name = "P8"
                xlSeries8.Values = "='P8'!P8CatValues"
                .SeriesCollection.newseries()
                Dim xlSeries9 As Excel.Series = .SeriesCollection(9)
                xlSeries9.Name = "P9"
                xlSeries9.Values = "='P9'!P9CatValues"
                .SeriesCollection.newseries()
                Dim xlSeries10 As Excel.Series = .SeriesCollection(10)
                xlSeries10.Name = "P10"
                xlSeries10.Values = "='P10'!P10CatValues"
                .SeriesCollection.newseries()
                Dim xlSeries11 As Excel.Series = .SeriesCollection(11)
                xlSeries11.Name = "P11"
                xlSeries11.Values = "='P11'!P11CatValues"
                .SeriesCollection.newseries()
                Dim xlSeries12 As Excel.Series = .SeriesCollection(12)
                xlSeries12.Name = "P12"
                xlSeries12.Values = "='P12'!P12CatValues"
                ' Only the first series is given category labels, taken from YTD.
                Try
                    xlSeries1.XValues = "='YTD'!Categories"
                Catch ex As Exception
                    mstrError = ex.Message
                End Try
            End With
        Catch ex As Exception
            mstrError = ex.Message
        End Try
    End Sub
    ''' <summary>
    ''' Builds the table named PT_Report at pstrDestCR on sheet pintDestTab from the source sheet's
    ''' whole used range. Both sheets must already be in mws, so WSOpen or WSAdd has to run first.
    ''' </summary>
    Public Sub PTCreate(ByVal pintDestTab As Integer, ByVal pstrDestCR As String, ByVal pintSrcTab As Integer)
        Try
            Dim rngDest As Excel.Range = mws(pintDestTab).Range(pstrDestCR)
            mPTCache = mapp.ActiveWorkbook.PivotCaches.Add(Excel.XlPivotTableSourceType.xlDatabase, mws(pintSrcTab).UsedRange)
            mPT = mws(pintDestTab).PivotTables.Add(PivotCache:=mPTCache, TableDestination:=rngDest, TableName:="PT_Report")
        Catch ex As Exception
            mstrError = ex.Message
        End Try
    End Sub
    ''' <summary>
    ''' Source is given as column and row bounds, for example (2, 4, 6, 100) gives B4:F100.
    ''' </summary>
    Public Sub PTCreate(ByVal pintDestTab As Integer, ByVal pstrDestCR As String, ByVal pintSrcTab As Integer, ByVal pintBegCol As Integer, ByVal pintBegRow As Integer, ByVal pintEndCol As Integer, ByVal pintEndRow As Integer)
        Dim strBeg As String = Me.strExcelCol(pintBegCol.ToString) & pintBegRow.ToString
        Dim strEnd As String = Me.strExcelCol(pintEndCol.ToString) & pintEndRow.ToString
        Dim strRange As String = strBeg & ":" & strEnd
        Try
            Dim rngDest As Excel.Range = mws(pintDestTab).Range(pstrDestCR)
            mPTCache = mapp.ActiveWorkbook.PivotCaches.Add(Excel.XlPivotTableSourceType.xlDatabase, mws(pintSrcTab).Range(strRange))
            mPT = mws(pintDestTab).PivotTables.Add(PivotCache:=mPTCache, TableDestination:=rngDest, TableName:="PT_Report")
        Catch ex As Exception
            mstrError = ex.Message
        End Try
    End Sub
    ''' <summary>
    ''' Source is given as an address string such as A4:F100.
    ''' </summary>
    Public Sub PTCreate(ByVal pintDestTab As Integer, ByVal pstrDestCR As String, ByVal pintSrcTab As Integer, ByVal pstrSrcRng As String)
        Try
            Dim rngDest As Excel.Range = mws(pintDestTab).Range(pstrDestCR)
            mPTCache = mapp.ActiveWorkbook.PivotCaches.Add(Excel.XlPivotTableSourceType.xlDatabase, mws(pintSrcTab).Range(pstrSrcRng))
            mPT = mws(pintDestTab).PivotTables.Add(PivotCache:=mPTCache, TableDestination:=rngDest, TableName:="PT_Report")
        Catch ex As Exception
            mstrError = ex.Message
        End Try
    End Sub
    ''' <summary>
    ''' Lays out mPT from the field slots. First come page fields and the first page's current item,
    ''' then row, column and data fields. Last come the report format, collapsing, style and fixed
    ''' placement of WEEK, CAT # and the values field. Does nothing until PTCreate has set mPT.
    ''' </summary>
    Public Sub PTUpdate(ByVal pintLastDataField As Integer)
        Try
            If IsNothing(mPT) Then Exit Sub
            With mPT
                ' Manual update defers relayout until all changes are made; both the end of the
                ' block and the handler turn it off again.
                .ManualUpdate = True
                For intSlot As Integer = 0 To 5
                    Try
                        ' An unset slot throws on Length and is passed over by its own handler, as
                        ' is a field name the cache lacks.
                        If strPageField(intSlot).Length > 0 Then
                            .PivotFields(strPageField(intSlot)).Orientation = Excel.XlPivotFieldOrientation.xlPageField
                        End If
                    Catch ex As Exception
                    End Try
                Next
                Try
                    ' Selects the item shown for the first page field from cell B4 of the second
                    ' sheet, which is named Data when CreateSpreadsheet built the workbook.
                    .PivotFields(strPageField(0)).CurrentPage = getWSValue(2, "4", "2")
                Catch ex As Exception
                End Try
                For intSlot As Integer = 0 To 5
                    Try
                        If strRowField(intSlot).Length > 0 Then
                            .PivotFields(strRowField(intSlot)).Orientation = Excel.XlPivotFieldOrientation.xlRowField
                        End If
                    Catch ex As Exception
                    End Try
                Next
                For intSlot As Integer = 0 To 5
                    Try
                        If strColField(intSlot).Length > 0 Then
                            .PivotFields(strColField(intSlot)).Orientation = Excel.XlPivotFieldOrientation.xlColumnField
                        End If
                    Catch ex As Exception
                    End Try
                Next
                ' pintLastDataField is the last data slot used, at most 15. Every slot up to it must hold a
                ' string, even an empty one. Here the Length test sits outside the inner handler,
                ' so an unset slot ends the whole update through the outer handler.
                For intSlot As Integer = 0 To pintLastDataField
                    If strDataField(intSlot).Length > 0 Then
                        Try
                            .PivotFields(strDataField(intSlot)).Orientation = Excel.XlPivotFieldOrientation.xlDataField
                            ' The new data field is found by the name Excel gives a summed field,
                            ' Sum of plus the source name. For example, Amount with Avg ends up
                            ' captioned Amount (Avg) and averaged, while any other calculation
                            ' keeps the Sum caption.
                            With .PivotFields("Sum of " & strDataField(intSlot))
                                Select Case strDataFieldCalc(intSlot)
                                    Case "Avg"
                                        .Caption = strDataField(intSlot) & " (" & strDataFieldCalc(intSlot) & ")"
                                        .Function = Excel.XlConsolidationFunction.xlAverage
                                        .NumberFormat = strDataFieldFormat(intSlot)
                                    Case "Cnt"
                                        .Caption = strDataField(intSlot) & " (" & strDataFieldCalc(intSlot) & ")"
                                        .Function = Excel.XlConsolidationFunction.xlCount
                                        .NumberFormat = strDataFieldFormat(intSlot)
                                    Case "Min"
                                        .Caption = strDataField(intSlot) & " (" & strDataFieldCalc(intSlot) & ")"
                                        .Function = Excel.XlConsolidationFunction.xlMin
                                        .NumberFormat = strDataFieldFormat(intSlot)
                                    Case "Max"
                                        .Caption = strDataField(intSlot) & " (" & strDataFieldCalc(intSlot) & ")"
                                        .Function = Excel.XlConsolidationFunction.xlMax
                                        .NumberFormat = strDataFieldFormat(intSlot)
                                    Case Else
                                        .Function = Excel.XlConsolidationFunction.xlSum
                                        .NumberFormat = strDataFieldFormat(intSlot)
                                End Select
                            End With
                        Catch ex As Exception
                        End Try
                    End If
                Next
                ' Applies Excel's built-in Report2 layout before fields are collapsed.
                .Format(Excel.XlPivotFormatType.xlReport2)
                ' Collapses every row field, starting from the last slot. Below, only the first
                ' item of the slot 0 field is opened again.
                For intSlot As Integer = 5 To 0 Step -1
                    Try
                        If strRowField(intSlot).Length > 0 Then
                            .PivotFields(strRowField(intSlot)).ShowDetail = False
                        End If
                    Catch ex As Exception
                    End Try
                Next
                Try
                    If strRowField(0).Length > 0 Then
                        .PivotFields(strRowField(0)).PivotItems(1).ShowDetail = True
                    End If
                Catch ex As Exception
                End Try
                ' After the toggles, the final state is the Medium19 style with both row and
                ' column stripes off.
                .TableStyle2 = "PivotStyleMedium19"
                .ShowTableStyleRowStripes = True
                .ShowTableStyleRowStripes = False
                .ShowTableStyleColumnStripes = True
                .ShowTableStyleColumnStripes = False
                Try
                    ' WEEK and then CAT # are each moved to column position 1, so when both exist
                    ' CAT # ends up first; a missing field is skipped.
                    With .PivotFields("WEEK")
                        .Orientation = Excel.XlPivotFieldOrientation.xlColumnField
                        .Position = 1
                    End With
                Catch ex As Exception
                End Try
                Try
                    With .PivotFields("CAT #")
                        .Orientation = Excel.XlPivotFieldOrientation.xlColumnField
                        .Position = 1
                    End With
                Catch ex As Exception
                End Try
                ' Moves the combined values field into rows at position 3; any failure is ignored.
                Try
                    With .DataPivotField
                        .Orientation = Excel.XlPivotFieldOrientation.xlRowField
                        .Position = 3
                    End With
                Catch ex As Exception
                End Try
                .ManualUpdate = False
            End With
        Catch ex As Exception
            ' Turns manual update off so the table still refreshes after a failure part way
            ' through.
            mstrError = ex.Message
            mPT.ManualUpdate = False
        End Try
    End Sub
    ''' <summary>
    ''' Fixed layout by field name: Salesperson, then Customer (pint 3) or SlsNum, as rows; Week as
    ''' columns; Qualified, Chances and Amount as data. Any missing field ends the method through
    ''' the handler.
    ''' </summary>
    Public Sub PTUpdateVendorDeals(ByVal pint As Integer)
        Try
            If IsNothing(mPT) Then Exit Sub
            With mPT
                .ManualUpdate = True
                With .PivotFields("Salesperson")
                    .Orientation = Excel.XlPivotFieldOrientation.xlRowField
                    .Position = 1
                End With
                If pint = 3 Then
                    With .PivotFields("Customer")
                        .Orientation = Excel.XlPivotFieldOrientation.xlRowField
                        .Position = 2
                    End With
                Else
                    With .PivotFields("SlsNum")
                        .Orientation = Excel.XlPivotFieldOrientation.xlRowField
                        .Position = 2
                    End With
                End If
                With .PivotFields("Week")
                    .Orientation = Excel.XlPivotFieldOrientation.xlColumnField
                    .Position = 1
                End With
                With .PivotFields("Qualified")
                    .Orientation = Excel.XlPivotFieldOrientation.xlDataField
                    .Position = 1
                End With
                With .PivotFields("Chances")
                    .Orientation = Excel.XlPivotFieldOrientation.xlDataField
                    .Position = 2
                End With
                With .PivotFields("Amount")
                    .Orientation = Excel.XlPivotFieldOrientation.xlDataField
                    .Position = 3
                End With
                .TableStyle2 = "PivotStyleMedium19"
                .ShowTableStyleRowStripes = True
                .ShowTableStyleRowStripes = False
                .ShowTableStyleColumnStripes = True
                .ShowTableStyleColumnStripes = False
                ' Subtotals(1) is the Automatic subtotal. It is turned on for every field when
                ' pint is 3 and off otherwise, and fields that reject it are skipped.
                For Each pf As Object In mPT.PivotFields
                    Try
                        If pint = 3 Then
                            pf.Subtotals(1) = True
                        Else
                            pf.Subtotals(1) = False
                        End If
                    Catch ex As Exception
                    End Try
                Next
                .ManualUpdate = False
            End With
        Catch ex As Exception
            mstrError = ex.Message
            mPT.ManualUpdate = False
        End Try
    End Sub
    ''' <summary>
    ''' Shorter layout with Salesperson and SlsNum as rows, Week as columns and only Amount as data;
    ''' pint only decides the subtotals.
    ''' </summary>
    Public Sub PTUpdateVendorDeals2(ByVal pint As Integer)
        Try
            If IsNothing(mPT) Then Exit Sub
            With mPT
                .ManualUpdate = True
                With .PivotFields("Salesperson")
                    .Orientation = Excel.XlPivotFieldOrientation.xlRowField
                    .Position = 1
                End With
                With .PivotFields("SlsNum")
                    .Orientation = Excel.XlPivotFieldOrientation.xlRowField
                    .Position = 2
                End With
                With .PivotFields("Week")
                    .Orientation = Excel.XlPivotFieldOrientation.xlColumnField
                    .Position = 1
                End With
                With .PivotFields("Amount")
                    .Orientation = Excel.XlPivotFieldOrientation.xlDataField
                    .Position = 1
                End With
                .TableStyle2 = "PivotStyleMedium19"
                .ShowTableStyleRowStripes = True
                .ShowTableStyleRowStripes = False
                .ShowTableStyleColumnStripes = True
                .ShowTableStyleColumnStripes = False
                For Each pf As Object In mPT.PivotFields
                    Try
                        If pint = 3 Then
                            pf.Subtotals(1) = True
                        Else
                            pf.Subtotals(1) = False
                        End If
                    Catch ex As Exception
                    End Try
                Next
                .ManualUpdate = False
            End With
        Catch ex As Exception
            mstrError = ex.Message
            mPT.ManualUpdate = False
        End Try
    End Sub
    ''' <summary>
    ''' Adds a further pivot table, named PivotTable plus pstrField, from mPTCache, so PTCreate must
    ''' have run first. It sums pstrField grouped by pstrGroup and shows the result as a 3-D pie.
    ''' The destination sheet has to be the active sheet, since the table and chart are looked up
    ''' through ActiveSheet after creation.
    ''' </summary>
    Public Sub PCCreate(ByVal pintDestTab As Integer, ByVal pstrDestCR As String, ByVal pintSrcTab As Integer, ByVal pstrField As String, ByVal pstrGroup As String)
        Dim strRange As String
        Dim strPTName As String = "PivotTable" & pstrField
        Try
            Dim rngDest As Excel.Range = mws(pintDestTab).Range(pstrDestCR)
            strRange = FindRange(pintSrcTab, "A4")
            Dim rngSrc As Excel.Range = mws(pintSrcTab).Range(strRange)
            mPTCache.CreatePivotTable(rngDest, strPTName)
            mapp.ActiveWorkbook.ShowPivotChartActiveFields = True
            ' Slots 1 to 5 only; slot 0 is left to PTUpdate. Scanning stops at the slot naming
            ' pstrGroup, so that field stays free to become the row field.
            For intSlot As Integer = 1 To 5
                Try
                    If strPageField(intSlot).Length > 0 Then
                        If strPageField(intSlot) = pstrGroup Then
                            Exit For
                        End If
                        mapp.ActiveSheet.PivotTables(strPTName).PivotFields(strPageField(intSlot)).Orientation = Excel.XlPivotFieldOrientation.xlPageField
                    End If
                    ' Sets the shown item from the cell named by the slot's sheet, row and column
                    ' properties; for an empty slot this throws and the handler moves on.
                    mapp.ActiveSheet.PivotTables(strPTName).PivotFields(strPageField(intSlot)).CurrentPage = getWSValue(strPageFieldSheet(intSlot), strPageFieldRow(intSlot), strPageFieldCol(intSlot))
                Catch ex As Exception
                End Try
            Next
            mapp.ActiveSheet.PivotTables(strPTName).PivotFields(pstrGroup).Orientation = Excel.XlPivotFieldOrientation.xlRowField
            With mapp.ActiveSheet.PivotTables(strPTName)
                .AddDataField(mapp.ActiveSheet.PivotTables(strPTName).PivotFields(pstrField), "Sum of " & pstrField, Excel.XlConsolidationFunction.xlSum)
                .PivotFields("Sum of " & pstrField).NumberFormat = "#,##0.00"
                .TableStyle2 = "PivotStyleDark16"
            End With
            mapp.ActiveWorkbook.ShowPivotChartActiveFields = False
            ' Reuses Chart 1 on the active sheet if present; otherwise it adds and selects a new
            ' chart so ActiveChart points at it.
            Try
                mapp.ActiveSheet.ChartObjects("Chart 1").Activate()
            Catch ex As Exception
                mws(pintDestTab).Shapes.AddChart().Select()
            End Try
            ' The chart's data is the table's display from A6 down to the row before Grand Total,
            ' found by FindRange on the destination sheet.
            strRange = FindRange(pintDestTab, "A6")
            rngSrc = mws(pintDestTab).Range(strRange)
            Dim xlChart As Excel.Chart = mapp.ActiveChart
            xlChart.SetSourceData(rngSrc)
            xlChart.ChartType = Excel.XlChartType.xl3DPie
            xlChart.ApplyLayout(2)
            xlChart.ChartStyle = 42
            xlChart.ClearToMatchStyle()
            xlChart.ChartTitle.Text = "Total " & pstrField & " by " & pstrGroup
        Catch ex As Exception
            mstrError = ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Creates Excel if needed and accepts major version 12 or later. For example, 16.0 passes,
    ''' while 11.0 returns False without setting a message.
    ''' </summary>
    Private Function AppCheckXLVersion() As Boolean
        Try
            If IsNothing(mapp) Then
                mapp = New Excel.Application
            End If
            If CDbl(mapp.Version) < 12 Then
                Return False
            End If
            Return True
        Catch ex As Exception
            mstrError = "This application requires Excel 2007, some features may not work as intended. (" & Str(mapp.Version) & ")"
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Shows Excel and adds a new workbook into mwb; mapp is reused if it already exists.
    ''' </summary>
    Private Function StartExcel() As Boolean
        Try
            If IsNothing(mapp) Then
                mapp = New Excel.Application
            End If
            mapp.Visible = True
            mwb = mapp.Workbooks.Add()
        Catch ex1 As Runtime.InteropServices.COMException
            Me.strError = "Excel Error: " & ex1.Source & "  " & Hex(ex1.ErrorCode) & " " & ex1.Message
            Return False
        Catch ex2 As Exception
            Me.strError = "Net Error: " & ex2.Source & " " & ex2.Message
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Saves mwb to gstrPathFile, quits Excel and drops mapp.
    ''' </summary>
    Private Function StopExcel() As Boolean
        Try
            If IsNothing(mapp) Then
                mapp = New Excel.Application
            End If
            mwb.SaveAs(gstrPathFile)
            mapp.Quit()
            mapp = Nothing
            ' Forces a collection so the released COM reference to Excel is freed promptly.
            GC.Collect()
        Catch ex1 As Runtime.InteropServices.COMException
            Me.strError = "Excel Error: " & ex1.Source & "  " & Hex(ex1.ErrorCode) & " " & ex1.Message
            Return False
        Catch ex2 As Exception
            Me.strError = "Net Error: " & ex2.Source & " " & ex2.Message
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Shows Excel, opens the file into mwb and activates it so ActiveWorkbook and ActiveSheet
    ''' refer to it.
    ''' </summary>
    Private Function WBOpen(ByVal pstrPathFile As String) As Boolean
        Try
            If IsNothing(mapp) Then
                mapp = New Excel.Application
            End If
            mapp.Visible = True
            mwb = mapp.Workbooks.Open(pstrPathFile)
            mwb.Activate()
            Return True
        Catch ex As Exception
            mstrError = ex.Message
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Saves, closes and quits Excel, then drops the reference so that later calls create a new
    ''' instance. pstrPathFile is passed as the file name at close.
    ''' </summary>
    Public Function WBClose(ByVal pstrPathFile As String) As Boolean
        Try
            ' Nothing happens and True is returned when no workbook was opened.
            If mwb IsNot Nothing Then
                mwb.Save()
                mwb.Close(True, pstrPathFile)
                mapp.Visible = False
                mapp.Quit()
                mapp = Nothing
            End If
            Return True
        Catch ex As Exception
            mstrError = ex.Message
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Posts WM_QUIT to Excel's main window when a workbook is held. It saves nothing and keeps
    ''' mapp and mwb set.
    ''' </summary>
    Public Function AppExit(ByVal pstrPathFile As String) As Boolean
        Try
            If mwb IsNot Nothing Then
                PostMessage(mapp.Hwnd, WM_QUIT, 0, 0)
            End If
            Return True
        Catch ex As Exception
            mstrError = ex.Message
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Saves the workbook and hides Excel, but leaves it running with mapp and mwb in place.
    ''' </summary>
    Public Function WBHide(ByVal pstrPathFile As String) As Boolean
        Try
            If mwb IsNot Nothing Then
                mwb.Save()
                mapp.Visible = False
            End If
            Return True
        Catch ex As Exception
            mstrError = ex.Message
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Selects sheet pintIndex, stores it in mws and names it. If that sheet doesn't exist, one
    ''' sheet is added after the last and the same index is tried again. The default name Tab
    ''' becomes Tab plus the sheet count on entry, for example Tab3 with three sheets.
    ''' </summary>
    Friend Function WSOpen(ByVal pintIndex As Integer, Optional ByVal pstrTabName As String = "Tab") As Boolean
        Try
            Dim intCount As Integer = mwb.Sheets.Count
            Try
                ' Only one sheet is ever added, so an index more than one past the count still
                ' fails, for example asking for 4 with 2 sheets. That error reaches the outer
                ' handler and returns False.
                CType(mapp.ActiveWorkbook.Sheets(pintIndex), Excel.Worksheet).Select()
                mws(pintIndex) = mapp.ActiveSheet
                If pstrTabName = "Tab" Then
                    mws(pintIndex).Name = pstrTabName & intCount.ToString
                Else
                    ' A rename Excel rejects, such as a name another sheet already has, also sends
                    ' control into the handler, which adds a sheet before trying again.
                    mws(pintIndex).Name = pstrTabName
                End If
            Catch ex As Exception
                mapp.ActiveWorkbook.Sheets.Add(, mapp.ActiveWorkbook.Sheets(intCount))
                CType(mapp.ActiveWorkbook.Sheets(pintIndex), Excel.Worksheet).Select()
                mws(pintIndex) = mapp.ActiveSheet
                If pstrTabName = "Tab" Then
                    mws(pintIndex).Name = pstrTabName & intCount.ToString
                Else
                    mws(pintIndex).Name = pstrTabName
                End If
            End Try
            Return True
        Catch ex As Exception
            mstrError = ex.Message
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Clears every row of the active sheet, contents and formats, then deletes its charts.
    ''' </summary>
    Public Sub WSClear()
        Try
            CType(mapp.ActiveWorkbook.ActiveSheet, Excel.Worksheet).Rows.Clear()
            ' Deletes from the last chart to the first, so removing one doesn't shift the indexes
            ' still to visit.
            For intChart As Integer = mapp.ActiveWorkbook.ActiveSheet.ChartObjects.Count To 1 Step -1
                Try
                    mapp.ActiveWorkbook.ActiveSheet.ChartObjects(intChart).Activate()
                    mapp.ActiveChart.Parent.Delete()
                Catch ex As Exception
                    mstrError = ex.Message
                End Try
            Next
            ' A second attempt on Chart 1. When the loop already removed every chart, this fails
            ' and leaves a message in strError even though clearing worked.
            Try
                mapp.ActiveWorkbook.ActiveSheet.ChartObjects("Chart 1").Activate()
                mapp.ActiveChart.Parent.Delete()
            Catch ex As Exception
                mstrError = ex.Message
            End Try
        Catch ex As Exception
            mstrError = ex.Message
        End Try
    End Sub
    ''' <summary>
    ''' Adds a sheet named pstrname after the last one and holds it in mws by its index.
    ''' </summary>
    Public Sub WSAdd(ByVal pstrname As String)
        Dim ws As Object = mapp.ActiveSheet
        Try
            ws = mapp.ActiveWorkbook.Sheets.Add(, mapp.ActiveWorkbook.Sheets(mapp.ActiveWorkbook.Sheets.Count))
            ws.Name = pstrname
            ' Stored by the new sheet's index; an index above 40 throws here after the sheet was
            ' already added and named.
            mws(ws.Index) = ws
        Catch ex As Exception
            mstrError = ex.Message
        End Try
    End Sub
    ''' <summary>
    ''' Deletes a sheet by name; prompts are suppressed only if OpenSpreadsheet has turned alerts
    ''' off.
    ''' </summary>
    Public Sub WSDelete(ByVal pstrname As String)
        Try
            mapp.ActiveWorkbook.Sheets(pstrname).Delete()
        Catch ex As Exception
            mstrError = ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Activates sheet pintWS and fills row 1, columns 1 to 10, with powers of two from 2 to 1024.
    ''' </summary>
    Private Function AddRange(ByVal pintWS As Integer) As Boolean
        Dim ws As Excel.Worksheet = mapp.ActiveSheet

        Try
            ws = mapp.Worksheets(pintWS)
            ws.activate()

            Dim intCol As Integer = 1
            Do
                mwb.Worksheets(pintWS).cells(1, intCol).value = 2 ^ intCol
                intCol = intCol + 1
            Loop While (intCol <= 10)

        Catch ex1 As Runtime.InteropServices.COMException
            Me.strError = "Excel Error: " & ex1.Source & "  " & Hex(ex1.ErrorCode) & " " & ex1.Message
            'Do Excel error stuff
            Return False
        Catch ex2 As Exception
            Me.strError = "Net Error: " & ex2.Source & " " & ex2.Message
            'Do Visual Basic error stuff
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Keeps the low 16 bits of an HRESULT, for example &amp;H80041234 gives &amp;H1234 (4660).
    ''' </summary>
    Private Function getErrCode(ByVal hresult As Integer) As Integer
        Return hresult And 65535
    End Function
    ''' <summary>
    ''' The start address must be one letter followed by one digit, such as A4 or A6, since only
    ''' those two characters are read.
    ''' </summary>
    Private Function FindRange(ByVal pintSrcTab As Integer, ByVal pstrSrcCR As String) As String
        'this gets the range that is the ranging of the display
        'it starts at pRange and goes down until it finds a
        'row marked Grand Total.
        Dim intColBeg As Integer = Me.intExcelCol(pstrSrcCR.Substring(0, 1))
        Dim intRowBeg As Integer = Val(pstrSrcCR.Substring(1, 1))
        Dim intColEnd As Integer = intColBeg
        Dim intRowEnd As Integer = intRowBeg

        Try
            'loops looking for the end of the data
            'goes down until it finds a row marked Grand Total, which is the last of the list
            For introws As Integer = intRowBeg To 99999
                ' And binds tighter than OrElse, so the scan stops at Grand Total on any row, but
                ' at an empty cell only after row 50. Blanks up to row 50 are taken into the
                ' block, and the Grand Total row itself is left out.
                If getWSValue(pintSrcTab, introws, intColBeg) = "Grand Total" OrElse
                   introws > 50 And getWSValue(pintSrcTab, introws, intColBeg) = "" Then
                    Exit For
                Else
                    intRowEnd = introws
                End If
            Next

            'loops looking for the end of the data
            'moves right until it a blank space
            For intcols As Integer = intColBeg To 100
                ' The column scan reads only the start row and goes no further than column 100.
                If getWSValue(pintSrcTab, intRowBeg, intcols) = "" Then
                    Exit For
                Else
                    intColEnd = intcols
                End If
            Next
            ' Example: starting at A6, with cells filled in columns A to C of row 6 and Grand
            ' Total at row 21, this gives $A$6:$C$20.
            Return Me.strExcelColRow(intRowBeg.ToString, intColBeg.ToString) & ":" & Me.strExcelColRow(intRowEnd.ToString, intColEnd.ToString)

        Catch ex As Exception
            mstrError = ex.Message
            Return "A1"
        End Try
    End Function
#End Region

End Class

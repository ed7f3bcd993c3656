' STAND-IN for Microsoft.Office.Interop.Excel and the Excel program behind it. The interop package
' is not served here and Excel is a host program that can't run here. This library holds only the
' types and members that clsSLExcel calls, early-bound and late-bound; where the real interop
' gives Object, so does this. Enumeration values are the documented ones.
' It does plain work: cells keep values, formulas (stored, not calculated) and formats; sort and
' replace change the cells; styles, names, pivot caches and tables, charts, series and pictures
' keep what is set on them. SaveAs and Save write the workbook as XML of this stand-in's own,
' which Workbooks.Open reads back. Failures throw COMException, as the host does.
Imports System.Globalization
Imports System.Runtime.InteropServices

Namespace Microsoft.Office.Interop.Excel

    Public Enum XlPattern
        xlPatternSolid = 1
    End Enum
    Public Enum XlPageOrientation
        xlPortrait = 1
        xlLandscape = 2
    End Enum
    Public Enum XlSortOrder
        xlAscending = 1
        xlDescending = 2
    End Enum
    Public Enum XlYesNoGuess
        xlGuess = 0
        xlYes = 1
        xlNo = 2
    End Enum
    Public Enum XlSortOrientation
        xlSortColumns = 1
        xlSortRows = 2
    End Enum
    Public Enum XlLineStyle
        xlContinuous = 1
    End Enum
    Public Enum XlBorderWeight
        xlThin = 2
    End Enum
    Public Enum XlColorIndex
        xlColorIndexAutomatic = -4105
    End Enum
    Public Enum XlVAlign
        xlVAlignCenter = -4108
    End Enum
    Public Enum XlHAlign
        xlHAlignCenter = -4108
        xlHAlignLeft = -4131
        xlHAlignRight = -4152
    End Enum
    Public Enum XlChartType
        xlLine = 4
        xl3DPie = -4102
    End Enum
    Public Enum XlPivotTableSourceType
        xlDatabase = 1
    End Enum
    Public Enum XlPivotFieldOrientation
        xlHidden = 0
        xlRowField = 1
        xlColumnField = 2
        xlPageField = 3
        xlDataField = 4
    End Enum
    Public Enum XlConsolidationFunction
        xlAverage = -4106
        xlCount = -4112
        xlMax = -4136
        xlMin = -4139
        xlSum = -4157
    End Enum
    Public Enum XlPivotFormatType
        xlReport2 = 1
    End Enum

    ''' <summary>
    ''' Cell addresses, value conversion and the errors the host raises.
    ''' </summary>
    Friend Module modExcel
        Friend Const intcMaxRows As Integer = 1048576
        Friend Const intcMaxCols As Integer = 16384

        Friend Function Fail(ByVal pstrMessage As String) As COMException
            Return New COMException(pstrMessage, &H800A03EC)
        End Function

        Friend Function ColNumber(ByVal pstrLetters As String) As Integer
            Dim intCol As Integer = 0
            For Each chr As Char In pstrLetters.ToUpper
                intCol = intCol * 26 + (AscW(chr) - 64)
            Next
            Return intCol
        End Function

        Friend Function ColLetters(ByVal pintCol As Integer) As String
            Dim strLetters As String = ""
            Do While pintCol > 0
                strLetters = ChrW(65 + (pintCol - 1) Mod 26) & strLetters
                pintCol = (pintCol - 1) \ 26
            Loop
            Return strLetters
        End Function

        ''' <summary>
        ''' "B4", "$AB$5", "A4:E120", "B:E" (whole columns) or "2:3" (whole rows) to row and
        ''' column bounds.
        ''' </summary>
        Friend Function ParseArea(ByVal pstrAddress As String) As Integer()
            Dim strParts() As String = pstrAddress.Replace("$", "").Trim.Split(":"c)
            If strParts.Length > 2 Then Throw Fail("Invalid range: " & pstrAddress)
            Dim intArea() As Integer = {0, 0, 0, 0}
            For intPart As Integer = 0 To strParts.Length - 1
                Dim objMatch = Text.RegularExpressions.Regex.Match(strParts(intPart), "^([A-Za-z]{0,3})([0-9]{0,7})$")
                If Not objMatch.Success OrElse strParts(intPart).Length = 0 Then Throw Fail("Invalid range: " & pstrAddress)
                Dim strCol As String = objMatch.Groups(1).Value
                Dim strRow As String = objMatch.Groups(2).Value
                If strParts.Length = 1 AndAlso (strCol = "" OrElse strRow = "") Then Throw Fail("Invalid range: " & pstrAddress)
                intArea(intPart * 2) = If(strRow = "", If(intPart = 0, 1, intcMaxRows), CInt(strRow))
                intArea(intPart * 2 + 1) = If(strCol = "", If(intPart = 0, 1, intcMaxCols), ColNumber(strCol))
            Next
            If strParts.Length = 1 Then
                intArea(2) = intArea(0)
                intArea(3) = intArea(1)
            End If
            If intArea(0) < 1 OrElse intArea(1) < 1 OrElse intArea(2) > intcMaxRows OrElse intArea(3) > intcMaxCols Then Throw Fail("Invalid range: " & pstrAddress)
            Return {Math.Min(intArea(0), intArea(2)), Math.Min(intArea(1), intArea(3)), Math.Max(intArea(0), intArea(2)), Math.Max(intArea(1), intArea(3))}
        End Function

        Friend Function Address(ByVal pintArea() As Integer) As String
            Dim strFirst As String = "$" & ColLetters(pintArea(1)) & "$" & pintArea(0)
            If pintArea(0) = pintArea(2) AndAlso pintArea(1) = pintArea(3) Then Return strFirst
            Return strFirst & ":$" & ColLetters(pintArea(3)) & "$" & pintArea(2)
        End Function

        ''' <summary>
        ''' Text that reads as a number is stored as a number, as when typed into a cell.
        ''' </summary>
        Friend Function CellContent(ByVal pobjValue As Object) As Object
            Dim dblValue As Double
            If TypeOf pobjValue Is String AndAlso Double.TryParse(CStr(pobjValue), NumberStyles.Float, CultureInfo.InvariantCulture, dblValue) Then Return dblValue
            If pobjValue IsNot Nothing AndAlso (IsNumeric(pobjValue) AndAlso Not TypeOf pobjValue Is String) Then Return CDbl(pobjValue)
            Return pobjValue
        End Function

        Friend Function Encode(ByVal pstrTag As String, ByVal pobjValue As Object) As XElement
            Dim objElement As New XElement(pstrTag)
            If pobjValue IsNot Nothing Then
                If TypeOf pobjValue Is [Enum] Then pobjValue = CInt(pobjValue)
                objElement.SetAttributeValue("t", Type.GetTypeCode(pobjValue.GetType).ToString)
                objElement.SetAttributeValue("v", Convert.ToString(pobjValue, CultureInfo.InvariantCulture))
            End If
            Return objElement
        End Function

        Friend Function Decode(ByVal pobjElement As XElement) As Object
            If pobjElement.Attribute("t") Is Nothing Then Return Nothing
            Dim intType = CType([Enum].Parse(GetType(TypeCode), pobjElement.Attribute("t").Value), TypeCode)
            Return Convert.ChangeType(pobjElement.Attribute("v").Value, intType, CultureInfo.InvariantCulture)
        End Function
    End Module

    Public Class Application
        Friend mobjWorkbooks As Workbooks
        Friend mobjActiveWorkbook As Workbook
        Friend mblnQuit As Boolean = False

        Public Sub New()
            mobjWorkbooks = New Workbooks(Me)
        End Sub

        Public ReadOnly Property Version As String
            Get
                ' Always gives "16.0" in this stub, whatever machine it runs on; Excel reports the
                ' version actually installed.
                Return "16.0"
            End Get
        End Property
        Public Property Visible As Boolean
        Public Property Interactive As Boolean = True
        Public Property AlertBeforeOverwriting As Boolean = True
        Public Property DisplayAlerts As Boolean = True

        ''' <summary>
        ''' This stand-in has no window.
        ''' </summary>
        Public ReadOnly Property Hwnd As Integer
            Get
                Return 0
            End Get
        End Property

        Public ReadOnly Property Workbooks As Workbooks
            Get
                Return mobjWorkbooks
            End Get
        End Property
        Public ReadOnly Property ActiveWorkbook As Workbook
            Get
                Return mobjActiveWorkbook
            End Get
        End Property
        Public ReadOnly Property ActiveSheet As Object
            Get
                If mobjActiveWorkbook Is Nothing Then Return Nothing
                Return mobjActiveWorkbook.ActiveSheet
            End Get
        End Property
        Public ReadOnly Property ActiveChart As Chart
            Get
                If mobjActiveWorkbook Is Nothing Then Return Nothing
                Return mobjActiveWorkbook.mobjActiveChart
            End Get
        End Property
        Public ReadOnly Property Worksheets As Sheets
            Get
                Return ActiveWorkbook.Worksheets
            End Get
        End Property

        ''' <summary>
        ''' Workspace files keep window positions; this stand-in has no windows, so there is
        ''' nothing to write.
        ''' </summary>
        Public Sub SaveWorkspace(Optional ByVal Filename As Object = Nothing)
        End Sub
        Public Sub Save(Optional ByVal Filename As Object = Nothing)
        End Sub

        ''' <summary>
        ''' Closes every workbook without saving. The host ends, so this instance opens no more.
        ''' </summary>
        Public Sub Quit()
            mobjWorkbooks.mlstBooks.Clear()
            mobjActiveWorkbook = Nothing
            mblnQuit = True
        End Sub
    End Class

    Public Class Workbooks
        Private mobjApp As Application
        Friend mlstBooks As New List(Of Workbook)

        Friend Sub New(ByVal pobjApp As Application)
            mobjApp = pobjApp
        End Sub

        ''' <summary>
        ''' A new workbook with one sheet, "Sheet1", which becomes the active workbook.
        ''' </summary>
        Public Function Add(Optional ByVal Template As Object = Nothing) As Workbook
            ' Template is ignored here, so every call gives a blank one-sheet book; Excel opens a
            ' copy of a named template file, or makes a book of the given sheet type, when
            ' Template is passed.
            Dim objBook As New Workbook(mobjApp)
            objBook.Sheets.Add()
            Open(objBook)
            Return objBook
        End Function

        ''' <summary>
        ''' Reads a workbook that SaveAs wrote.
        ''' </summary>
        Public Function Open(ByVal Filename As String) As Workbook
            If Not IO.File.Exists(Filename) Then Throw Fail("Sorry, we couldn't find " & Filename & ".")
            Dim objBook As New Workbook(mobjApp)
            objBook.Load(Filename)
            Open(objBook)
            Return objBook
        End Function

        Private Sub Open(ByVal pobjBook As Workbook)
            If mobjApp.mblnQuit Then Throw Fail("The RPC server is unavailable.")
            mlstBooks.Add(pobjBook)
            mobjApp.mobjActiveWorkbook = pobjBook
        End Sub
    End Class

    Public Class Workbook
        Friend mobjApp As Application
        Friend mlstSheets As New List(Of Worksheet)
        Friend mobjActiveSheet As Worksheet
        Friend mobjActiveChart As Chart
        Friend mintSheetsMade As Integer = 0
        Private mstrFullName As String = ""
        Private mobjStyles As New Styles
        Private mobjNames As New Names
        Private mobjCaches As New PivotCaches

        Friend Sub New(ByVal pobjApp As Application)
            mobjApp = pobjApp
        End Sub

        Public ReadOnly Property Sheets As Sheets
            Get
                Return New Sheets(Me)
            End Get
        End Property
        Public ReadOnly Property Worksheets As Sheets
            Get
                Return New Sheets(Me)
            End Get
        End Property
        Public ReadOnly Property Styles As Styles
            Get
                Return mobjStyles
            End Get
        End Property
        Public ReadOnly Property Names As Names
            Get
                Return mobjNames
            End Get
        End Property
        Public Function PivotCaches() As PivotCaches
            Return mobjCaches
        End Function
        Public Property ShowPivotChartActiveFields As Boolean
        Public ReadOnly Property ActiveSheet As Object
            Get
                Return mobjActiveSheet
            End Get
        End Property

        Public Sub Activate()
            mobjApp.mobjActiveWorkbook = Me
        End Sub

        Public Sub SaveAs(ByVal Filename As Object)
            mstrFullName = CStr(Filename)
            Save()
        End Sub

        Public Sub Save()
            If mstrFullName = "" Then Throw Fail("The workbook has no file name; use SaveAs.")
            Dim objRoot As New XElement("workbook", New XAttribute("active", mobjActiveSheet.Name))
            For Each objStyle As Style In mobjStyles.mlstStyles
                objRoot.Add(New XElement("style", New XAttribute("name", objStyle.Name), objStyle.Font.ToXml("Font"), objStyle.Interior.ToXml("Interior")))
            Next
            For Each objName As Name In mobjNames.mlstNames
                objRoot.Add(New XElement("name", New XAttribute("name", objName.Name), New XAttribute("refersTo", objName.RefersTo)))
            Next
            For Each objSheet As Worksheet In mlstSheets
                objRoot.Add(objSheet.ToXml)
            Next
            objRoot.Save(mstrFullName)
        End Sub

        Friend Sub Load(ByVal pstrFilename As String)
            Dim objRoot As XElement = XElement.Load(pstrFilename)
            mstrFullName = pstrFilename
            For Each objElement As XElement In objRoot.Elements("style")
                Dim objStyle As Style = mobjStyles.Add(objElement.Attribute("name").Value)
                objStyle.Font.FromXml(objElement, "Font")
                objStyle.Interior.FromXml(objElement, "Interior")
            Next
            For Each objElement As XElement In objRoot.Elements("name")
                mobjNames.Add(objElement.Attribute("name").Value, objElement.Attribute("refersTo").Value)
            Next
            For Each objElement As XElement In objRoot.Elements("sheet")
                Dim objSheet As New Worksheet(Me, objElement.Attribute("name").Value)
                mlstSheets.Add(objSheet)
            Next
            ' Pivot tables may read from any sheet, so every sheet exists before any is filled.
            For Each objElement As XElement In objRoot.Elements("sheet")
                mlstSheets.Find(Function(ws) ws.Name = objElement.Attribute("name").Value).FromXml(objElement)
            Next
            mintSheetsMade = mlstSheets.Count
            mobjActiveSheet = mlstSheets.Find(Function(ws) ws.Name = objRoot.Attribute("active").Value)
        End Sub

        ''' <summary>
        ''' With SaveChanges True the workbook is saved, under Filename where one is given.
        ''' </summary>
        Public Sub Close(Optional ByVal SaveChanges As Object = Nothing, Optional ByVal Filename As Object = Nothing)
            ' With SaveChanges omitted the book closes unsaved and nothing is asked; Excel asks
            ' the user whether to save when the book has unsaved changes and alerts are on.
            If SaveChanges IsNot Nothing AndAlso CBool(SaveChanges) Then
                If Filename IsNot Nothing Then SaveAs(Filename) Else Save()
            End If
            mobjApp.mobjWorkbooks.mlstBooks.Remove(Me)
            If mobjApp.mobjActiveWorkbook Is Me Then mobjApp.mobjActiveWorkbook = mobjApp.mobjWorkbooks.mlstBooks.LastOrDefault
        End Sub

        Friend Function FindSheet(ByVal pstrName As String) As Worksheet
            Dim objSheet = mlstSheets.Find(Function(ws) String.Equals(ws.Name, pstrName, StringComparison.OrdinalIgnoreCase))
            If objSheet Is Nothing Then Throw Fail("Subscript out of range: " & pstrName)
            Return objSheet
        End Function
    End Class

    Public Class Sheets
        Implements IEnumerable
        Private mobjBook As Workbook

        Friend Sub New(ByVal pobjBook As Workbook)
            mobjBook = pobjBook
        End Sub

        Private ReadOnly Property List As List(Of Worksheet)
            Get
                If mobjBook Is Nothing Then Return New List(Of Worksheet)
                Return mobjBook.mlstSheets
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        ''' <summary>
        ''' A sheet by its position (from 1) or its name.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As Object
            Get
                If TypeOf Index Is String Then Return mobjBook.FindSheet(CStr(Index))
                Dim intIndex As Integer = CInt(Index)
                If intIndex < 1 OrElse intIndex > List.Count Then Throw New COMException("Invalid index.", &H8002000B)
                Return List(intIndex - 1)
            End Get
        End Property

        ''' <summary>
        ''' A new sheet, before Before or after After (else before the active sheet), named
        ''' "Sheet" and the next number; it becomes the active sheet.
        ''' </summary>
        Public Function Add(Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing, Optional ByVal Count As Object = Nothing, Optional ByVal Type As Object = Nothing) As Object
            ' Count and Type are ignored, so each call adds exactly one worksheet; Excel adds
            ' Count sheets and can add other sheet types.
            mobjBook.mintSheetsMade += 1
            Dim objSheet As New Worksheet(mobjBook, "Sheet" & mobjBook.mintSheetsMade)
            Dim intAt As Integer
            If After IsNot Nothing Then
                intAt = List.IndexOf(CType(After, Worksheet)) + 1
            ElseIf Before IsNot Nothing Then
                intAt = List.IndexOf(CType(Before, Worksheet))
            Else
                intAt = Math.Max(0, List.IndexOf(mobjBook.mobjActiveSheet))
            End If
            List.Insert(intAt, objSheet)
            mobjBook.mobjActiveSheet = objSheet
            Return objSheet
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.GetEnumerator
        End Function
    End Class

    ''' <summary>
    ''' One format setting laid on a block of cells; a later one wins where they overlap.
    ''' </summary>
    Friend Class FormatArea
        Friend intArea() As Integer
        Friend strKey As String
        Friend objValue As Object
    End Class

    Public Class Worksheet
        Private mstrName As String
        Friend mobjBook As Workbook
        Friend mdicCells As New Dictionary(Of Long, Object)
        Friend mlstFormats As New List(Of FormatArea)
        Friend mdicWidths As New Dictionary(Of Integer, Double)
        Friend mdicHeights As New Dictionary(Of Integer, Double)
        Friend mlstShapes As New List(Of Shape)
        Friend mlstPivots As New List(Of PivotTable)
        Friend mintShapesMade As Integer = 0
        Private mobjPageSetup As New PageSetup

        Friend Sub New(ByVal pobjBook As Workbook, ByVal pstrName As String)
            mobjBook = pobjBook
            mstrName = pstrName
        End Sub

        ''' <summary>
        ''' A sheet name is unique in its workbook, whatever the case.
        ''' </summary>
        Public Property Name As String
            Get
                Return mstrName
            End Get
            Set(ByVal value As String)
                ' Only uniqueness is checked in this stub; Excel also rejects empty names, names
                ' longer than 31 characters and names containing characters such as : \ / ? * [ or
                ' ].
                If mobjBook.mlstSheets.Exists(Function(ws) ws IsNot Me AndAlso String.Equals(ws.Name, value, StringComparison.OrdinalIgnoreCase)) Then
                    Throw Fail("That name is already taken. Try a different one.")
                End If
                mstrName = value
            End Set
        End Property
        Public ReadOnly Property Index As Integer
            Get
                Return mobjBook.mlstSheets.IndexOf(Me) + 1
            End Get
        End Property
        Public ReadOnly Property Parent As Object
            Get
                Return mobjBook
            End Get
        End Property
        Public ReadOnly Property PageSetup As PageSetup
            Get
                Return mobjPageSetup
            End Get
        End Property
        Public ReadOnly Property Shapes As Shapes
            Get
                Return New Shapes(Me)
            End Get
        End Property

        Public ReadOnly Property Range(ByVal Cell1 As Object, Optional ByVal Cell2 As Object = Nothing) As Range
            Get
                ' Cell1 and Cell2 are taken as address text here; Excel also accepts Range
                ' objects, defined names and comma-separated unions, which fail in this stub.
                Dim intArea() As Integer = ParseArea(CStr(Cell1))
                If Cell2 IsNot Nothing Then
                    Dim intArea2() As Integer = ParseArea(CStr(Cell2))
                    intArea = {Math.Min(intArea(0), intArea2(0)), Math.Min(intArea(1), intArea2(1)), Math.Max(intArea(2), intArea2(2)), Math.Max(intArea(3), intArea2(3))}
                End If
                Return New Range(Me, intArea)
            End Get
        End Property
        Public ReadOnly Property Rows As Range
            Get
                Return New Range(Me, {1, 1, intcMaxRows, intcMaxCols}, "Rows")
            End Get
        End Property

        ''' <summary>
        ''' From the first to the last filled cell; A1 on an empty sheet.
        ''' </summary>
        Public ReadOnly Property UsedRange As Range
            Get
                ' Only cells that hold content count here; Excel's used range also covers cells
                ' that carry formatting alone.
                If mdicCells.Count = 0 Then Return New Range(Me, {1, 1, 1, 1})
                Dim intRows = mdicCells.Keys.Select(Function(k) CInt(k \ intcMaxCols)).ToList
                Dim intCols = mdicCells.Keys.Select(Function(k) CInt(k Mod intcMaxCols) + 1).ToList
                Return New Range(Me, {intRows.Min, intCols.Min, intRows.Max, intCols.Max})
            End Get
        End Property

        Public Sub [Select](Optional ByVal Replace As Object = Nothing)
            mobjBook.mobjActiveSheet = Me
        End Sub
        Public Sub Activate()
            mobjBook.mobjActiveSheet = Me
        End Sub
        ''' <summary>
        ''' Takes the sheet out of its workbook; the sheet beside it becomes the active one. The last
        ''' sheet can't go.
        ''' </summary>
        Public Sub Delete()
            ' No confirmation is asked, even with DisplayAlerts True; Excel asks before deleting a
            ' sheet when alerts are on.
            If mobjBook.mlstSheets.Count = 1 Then Throw Fail("A workbook must contain at least one visible worksheet.")
            Dim intAt As Integer = mobjBook.mlstSheets.IndexOf(Me)
            mobjBook.mlstSheets.RemoveAt(intAt)
            If mobjBook.mobjActiveSheet Is Me Then mobjBook.mobjActiveSheet = mobjBook.mlstSheets(Math.Min(intAt, mobjBook.mlstSheets.Count - 1))
        End Sub

        ''' <summary>
        ''' The sheet's pivot tables, or one of them by name or position.
        ''' </summary>
        Public Function PivotTables(Optional ByVal Index As Object = Nothing) As Object
            If Index Is Nothing Then Return New PivotTables(Me)
            Dim objTable As PivotTable
            If TypeOf Index Is String Then
                objTable = mlstPivots.Find(Function(pt) String.Equals(pt.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
            Else
                objTable = mlstPivots.ElementAtOrDefault(CInt(Index) - 1)
            End If
            If objTable Is Nothing Then Throw Fail("Unable to get the PivotTables property of the Worksheet class")
            Return objTable
        End Function

        ''' <summary>
        ''' An embedded chart by name ("Chart 1") or position; with no index, all of them.
        ''' </summary>
        Public Function ChartObjects(Optional ByVal Index As Object = Nothing) As Object
            Dim lstCharts = mlstShapes.Where(Function(sh) sh.mobjChart IsNot Nothing).ToList
            ' With no index this gives only a count, so it can't be enumerated or used to add
            ' charts, unlike Excel's ChartObjects collection.
            If Index Is Nothing Then Return New ChartObjects With {.Count = lstCharts.Count}
            Dim objShape As Shape
            If TypeOf Index Is String Then
                objShape = lstCharts.Find(Function(sh) String.Equals(sh.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
            Else
                objShape = lstCharts.ElementAtOrDefault(CInt(Index) - 1)
            End If
            If objShape Is Nothing Then Throw Fail("Unable to get the ChartObjects property of the Worksheet class")
            Return New ChartObject(objShape)
        End Function

        Friend Shared Function CellKey(ByVal pintRow As Integer, ByVal pintCol As Integer) As Long
            Return CLng(pintRow) * intcMaxCols + pintCol - 1
        End Function

        Friend Function GetCell(ByVal pintRow As Integer, ByVal pintCol As Integer) As Object
            Dim objValue As Object = Nothing
            mdicCells.TryGetValue(CellKey(pintRow, pintCol), objValue)
            Return objValue
        End Function

        Friend Sub SetCell(ByVal pintRow As Integer, ByVal pintCol As Integer, ByVal pobjValue As Object)
            pobjValue = CellContent(pobjValue)
            If pobjValue Is Nothing OrElse (TypeOf pobjValue Is String AndAlso CStr(pobjValue) = "") Then
                mdicCells.Remove(CellKey(pintRow, pintCol))
            Else
                mdicCells(CellKey(pintRow, pintCol)) = pobjValue
            End If
        End Sub

        ''' <summary>
        ''' The filled cells inside an area, as (row, column) pairs.
        ''' </summary>
        Friend Function CellsIn(ByVal pintArea() As Integer) As List(Of Integer())
            Return mdicCells.Keys.Select(Function(k) New Integer() {CInt(k \ intcMaxCols), CInt(k Mod intcMaxCols) + 1}).
                Where(Function(rc) rc(0) >= pintArea(0) AndAlso rc(0) <= pintArea(2) AndAlso rc(1) >= pintArea(1) AndAlso rc(1) <= pintArea(3)).ToList
        End Function

        Friend Function GetFormat(ByVal pintRow As Integer, ByVal pintCol As Integer, ByVal pstrKey As String) As Object
            For intIndex As Integer = mlstFormats.Count - 1 To 0 Step -1
                Dim objFormat As FormatArea = mlstFormats(intIndex)
                If objFormat.strKey = pstrKey AndAlso pintRow >= objFormat.intArea(0) AndAlso pintRow <= objFormat.intArea(2) AndAlso pintCol >= objFormat.intArea(1) AndAlso pintCol <= objFormat.intArea(3) Then Return objFormat.objValue
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Column width in characters (8.43 by default) and row height in points (15). A character
        ''' is 7 pixels, a column has 5 more, and a pixel is 0.75 points.
        ''' </summary>
        Friend Function ColWidth(ByVal pintCol As Integer) As Double
            Return If(mdicWidths.ContainsKey(pintCol), mdicWidths(pintCol), 8.43)
        End Function
        Friend Function RowHeight(ByVal pintRow As Integer) As Double
            Return If(mdicHeights.ContainsKey(pintRow), mdicHeights(pintRow), 15.0)
        End Function
        Friend Shared Function WidthPoints(ByVal pdblChars As Double) As Double
            Return Math.Round(pdblChars * 7 + 5) * 0.75
        End Function

        Friend Function ToXml() As XElement
            Dim objSheet As New XElement("sheet", New XAttribute("name", mstrName))
            For Each objCell In mdicCells
                Dim objElement As XElement = Encode("c", objCell.Value)
                objElement.SetAttributeValue("k", objCell.Key)
                objSheet.Add(objElement)
            Next
            For Each objFormat As FormatArea In mlstFormats
                Dim objElement As XElement = Encode("f", objFormat.objValue)
                objElement.SetAttributeValue("a", String.Join(",", objFormat.intArea))
                objElement.SetAttributeValue("k", objFormat.strKey)
                objSheet.Add(objElement)
            Next
            For Each objWidth In mdicWidths
                objSheet.Add(New XElement("w", New XAttribute("c", objWidth.Key), New XAttribute("v", objWidth.Value)))
            Next
            For Each objHeight In mdicHeights
                objSheet.Add(New XElement("h", New XAttribute("r", objHeight.Key), New XAttribute("v", objHeight.Value)))
            Next
            For Each objShape As Shape In mlstShapes
                objSheet.Add(objShape.ToXml)
            Next
            For Each objTable As PivotTable In mlstPivots
                objSheet.Add(objTable.ToXml)
            Next
            Dim objPage As New XElement("pagesetup")
            For Each objProperty In GetType(PageSetup).GetProperties
                Dim objSetting As XElement = Encode("p", objProperty.GetValue(mobjPageSetup))
                objSetting.SetAttributeValue("n", objProperty.Name)
                objPage.Add(objSetting)
            Next
            objSheet.Add(objPage)
            Return objSheet
        End Function

        Friend Sub FromXml(ByVal pobjSheet As XElement)
            For Each objElement As XElement In pobjSheet.Elements("c")
                mdicCells(CLng(objElement.Attribute("k").Value)) = Decode(objElement)
            Next
            For Each objElement As XElement In pobjSheet.Elements("f")
                mlstFormats.Add(New FormatArea With {.intArea = objElement.Attribute("a").Value.Split(","c).Select(Function(s) CInt(s)).ToArray, .strKey = objElement.Attribute("k").Value, .objValue = Decode(objElement)})
            Next
            For Each objElement As XElement In pobjSheet.Elements("w")
                mdicWidths(CInt(objElement.Attribute("c").Value)) = CDbl(objElement.Attribute("v").Value)
            Next
            For Each objElement As XElement In pobjSheet.Elements("h")
                mdicHeights(CInt(objElement.Attribute("r").Value)) = CDbl(objElement.Attribute("v").Value)
            Next
            For Each objElement As XElement In pobjSheet.Elements("shape")
                mlstShapes.Add(Shape.FromXml(Me, objElement))
            Next
            mintShapesMade = mlstShapes.Count
            For Each objElement As XElement In pobjSheet.Elements("pivot")
                mlstPivots.Add(PivotTable.FromXml(Me, objElement))
            Next
            For Each objSetting As XElement In pobjSheet.Element("pagesetup").Elements("p")
                GetType(PageSetup).GetProperty(objSetting.Attribute("n").Value).SetValue(mobjPageSetup, Decode(objSetting))
            Next
        End Sub
    End Class

    Public Class PageSetup
        Public Property Orientation As Object = XlPageOrientation.xlPortrait
        Public Property Zoom As Object = 100
        Public Property FitToPagesWide As Object = 1
        Public Property FitToPagesTall As Object = 1
        Public Property PrintGridLines As Boolean
        Public Property PrintTitleRows As String = ""
        Public Property LeftMargin As Double = 50.4
        Public Property RightMargin As Double = 50.4
        Public Property TopMargin As Double = 54
        Public Property BottomMargin As Double = 54
    End Class

    ''' <summary>
    ''' Settings kept by name: for a cell range they are laid on the cells, for a style they are
    ''' the style's own. Font and Interior both have a Color and a ColorIndex.
    ''' </summary>
    Public MustInherit Class FormatSettings
        Friend mobjRange As Range
        Friend mstrPrefix As String
        Private mdicValues As New Dictionary(Of String, Object)

        Public Property Color As Object
            Get
                Return GetSetting("Color")
            End Get
            Set(ByVal value As Object)
                SetSetting("Color", value)
            End Set
        End Property
        Public Property ColorIndex As Object
            Get
                Return GetSetting("ColorIndex")
            End Get
            Set(ByVal value As Object)
                SetSetting("ColorIndex", value)
            End Set
        End Property

        Protected Function GetSetting(ByVal pstrName As String) As Object
            ' An unset setting reads as Nothing here, and a multi-cell range reports its first
            ' cell; Excel reports the setting in effect (a new book's font, for example) and Null
            ' where the cells differ.
            If mobjRange IsNot Nothing Then Return mobjRange.GetFormat(mstrPrefix & pstrName)
            Dim objValue As Object = Nothing
            mdicValues.TryGetValue(pstrName, objValue)
            Return objValue
        End Function

        Protected Sub SetSetting(ByVal pstrName As String, ByVal pobjValue As Object)
            If mobjRange IsNot Nothing Then mobjRange.SetFormat(mstrPrefix & pstrName, pobjValue) Else mdicValues(pstrName) = pobjValue
        End Sub

        Friend Function ToXml(ByVal pstrTag As String) As XElement
            Dim objElement As New XElement(pstrTag)
            For Each objValue In mdicValues
                Dim objSetting As XElement = Encode("p", objValue.Value)
                objSetting.SetAttributeValue("n", objValue.Key)
                objElement.Add(objSetting)
            Next
            Return objElement
        End Function

        Friend Sub FromXml(ByVal pobjParent As XElement, ByVal pstrTag As String)
            For Each objSetting As XElement In pobjParent.Element(pstrTag).Elements("p")
                mdicValues(objSetting.Attribute("n").Value) = Decode(objSetting)
            Next
        End Sub
    End Class

    Public Class Font
        Inherits FormatSettings
        Public Property Name As Object
            Get
                Return GetSetting("Name")
            End Get
            Set(ByVal value As Object)
                SetSetting("Name", value)
            End Set
        End Property
        Public Property Size As Object
            Get
                Return GetSetting("Size")
            End Get
            Set(ByVal value As Object)
                SetSetting("Size", value)
            End Set
        End Property
        Public Property Bold As Object
            Get
                Return GetSetting("Bold")
            End Get
            Set(ByVal value As Object)
                SetSetting("Bold", value)
            End Set
        End Property
        Public Property Underline As Object
            Get
                Return GetSetting("Underline")
            End Get
            Set(ByVal value As Object)
                SetSetting("Underline", value)
            End Set
        End Property
    End Class

    Public Class Interior
        Inherits FormatSettings
        Public Property Pattern As Object
            Get
                Return GetSetting("Pattern")
            End Get
            Set(ByVal value As Object)
                SetSetting("Pattern", value)
            End Set
        End Property
    End Class

    Public Class Style
        Public ReadOnly Property Name As String
        Public ReadOnly Property Font As New Font
        Public ReadOnly Property Interior As New Interior

        Friend Sub New(ByVal pstrName As String)
            Name = pstrName
        End Sub
    End Class

    Public Class Styles
        Implements IEnumerable
        Friend mlstStyles As New List(Of Style)

        ''' <summary>
        ''' A new style; a name the workbook already has fails.
        ''' </summary>
        Public Function Add(ByVal Name As String) As Style
            If Exists(Name) Then Throw Fail("Add method of Styles class failed")
            Dim objStyle As New Style(Name)
            mlstStyles.Add(objStyle)
            Return objStyle
        End Function

        Friend Function Exists(ByVal pstrName As String) As Boolean
            ' Only Normal counts as built in here; Excel also has built-in styles such as Comma,
            ' Currency, Percent and Good, so setting Range.Style to one of those fails in this
            ' stub but works in Excel.
            Return pstrName = "Normal" OrElse mlstStyles.Exists(Function(st) String.Equals(st.Name, pstrName, StringComparison.OrdinalIgnoreCase))
        End Function

        Default Public ReadOnly Property Item(ByVal Index As Object) As Style
            Get
                ' Normal is not in the list, so Styles("Normal") fails here, while Excel returns
                ' its built-in Normal style.
                Dim objStyle = If(TypeOf Index Is String, mlstStyles.Find(Function(st) String.Equals(st.Name, CStr(Index), StringComparison.OrdinalIgnoreCase)), mlstStyles.ElementAtOrDefault(CInt(Index) - 1))
                If objStyle Is Nothing Then Throw Fail("Unable to get the Item property of the Styles class")
                Return objStyle
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mlstStyles.GetEnumerator
        End Function
    End Class

    Public Class Name
        Public Property Name As String
        Public Property RefersTo As String
    End Class

    Public Class Names
        Friend mlstNames As New List(Of Name)

        ''' <summary>
        ''' Adds a name, or points an existing one of that name elsewhere.
        ''' </summary>
        Public Function Add(Optional ByVal Name As Object = Nothing, Optional ByVal RefersTo As Object = Nothing) As Name
            Dim objName = mlstNames.Find(Function(nm) String.Equals(nm.Name, CStr(Name), StringComparison.OrdinalIgnoreCase))
            If objName Is Nothing Then
                objName = New Name With {.Name = CStr(Name)}
                mlstNames.Add(objName)
            End If
            objName.RefersTo = CStr(RefersTo)
            Return objName
        End Function
    End Class

    Public Class Range
        Friend mobjSheet As Worksheet
        Friend mintArea() As Integer
        Private mstrCount As String

        Friend Sub New(ByVal pobjSheet As Worksheet, ByVal pintArea() As Integer, Optional ByVal pstrCount As String = "Cells")
            mobjSheet = pobjSheet
            mintArea = pintArea
            mstrCount = pstrCount
        End Sub

        Public ReadOnly Property Address As String
            Get
                Return modExcel.Address(mintArea)
            End Get
        End Property

        ''' <summary>
        ''' Cells, or rows for a Rows view, or columns for a Columns view.
        ''' </summary>
        Public ReadOnly Property Count As Integer
            Get
                Dim lngRows As Long = mintArea(2) - mintArea(0) + 1
                Dim lngCols As Long = mintArea(3) - mintArea(1) + 1
                Select Case mstrCount
                    Case "Rows" : Return CInt(lngRows)
                    Case "Columns" : Return CInt(lngCols)
                    ' A range of more cells than Integer.MaxValue, such as a whole sheet (1048576
                    ' × 16384), gives Integer.MaxValue here; Excel's Count raises an overflow
                    ' there, and CountLarge gives the true number.
                    Case Else : Return CInt(Math.Min(lngRows * lngCols, Integer.MaxValue))
                End Select
            End Get
        End Property
        Public ReadOnly Property Rows As Range
            Get
                Return New Range(mobjSheet, mintArea, "Rows")
            End Get
        End Property
        Public ReadOnly Property Columns As Range
            Get
                Return New Range(mobjSheet, mintArea, "Columns")
            End Get
        End Property

        ''' <summary>
        ''' The first cell's content on read; every cell of the range on write.
        ''' </summary>
        Public Property Value As Object
            Get
                ' For a range of several cells Excel returns a two-dimensional array of all the
                ' values; this stub gives the first cell's value only.
                Return mobjSheet.GetCell(mintArea(0), mintArea(1))
            End Get
            Set(ByVal value As Object)
                ' An array is not spread over the cells here: each cell gets the whole value.
                ' Excel places a two-dimensional array element by element.
                For intRow As Integer = mintArea(0) To mintArea(2)
                    For intCol As Integer = mintArea(1) To mintArea(3)
                        mobjSheet.SetCell(intRow, intCol, value)
                    Next
                Next
            End Set
        End Property
        Public Property Value2 As Object
            Get
                ' Value2 is the same as Value here; Excel's Value2 gives a date cell as its plain
                ' Double serial number rather than a Date.
                Return Value
            End Get
            Set(ByVal value As Object)
                Me.Value = value
            End Set
        End Property
        Public Property Formula As Object
            Get
                Return If(Value Is Nothing, "", Convert.ToString(Value, CultureInfo.InvariantCulture))
            End Get
            Set(ByVal value As Object)
                Me.Value = value
            End Set
        End Property

        Friend Function GetFormat(ByVal pstrKey As String) As Object
            Return mobjSheet.GetFormat(mintArea(0), mintArea(1), pstrKey)
        End Function
        Friend Sub SetFormat(ByVal pstrKey As String, ByVal pobjValue As Object)
            mobjSheet.mlstFormats.Add(New FormatArea With {.intArea = mintArea, .strKey = pstrKey, .objValue = pobjValue})
        End Sub

        ''' <summary>
        ''' The name of the cells' style; setting a name the workbook lacks fails.
        ''' </summary>
        Public Property Style As Object
            Get
                ' Gives the style's name as text here; Excel's Range.Style gives a Style object.
                Return If(GetFormat("Style"), "Normal")
            End Get
            Set(ByVal value As Object)
                Dim strName As String = If(TypeOf value Is Style, CType(value, Style).Name, CStr(value))
                If Not mobjSheet.mobjBook.Styles.Exists(strName) Then Throw Fail("Unable to set the Style property of the Range class")
                SetFormat("Style", strName)
            End Set
        End Property
        Public Property NumberFormat As Object
            Get
                Return If(GetFormat("NumberFormat"), "General")
            End Get
            Set(ByVal value As Object)
                SetFormat("NumberFormat", value)
            End Set
        End Property
        Public Property HorizontalAlignment As Object
            Get
                ' Unset, this reads as Nothing here; Excel gives xlGeneral.
                Return GetFormat("HorizontalAlignment")
            End Get
            Set(ByVal value As Object)
                SetFormat("HorizontalAlignment", value)
            End Set
        End Property
        Public Property VerticalAlignment As Object
            Get
                ' Unset, this reads as Nothing here; Excel gives xlBottom.
                Return GetFormat("VerticalAlignment")
            End Get
            Set(ByVal value As Object)
                SetFormat("VerticalAlignment", value)
            End Set
        End Property
        Public Property WrapText As Object
            Get
                Return If(GetFormat("WrapText"), False)
            End Get
            Set(ByVal value As Object)
                SetFormat("WrapText", value)
            End Set
        End Property

        ''' <summary>
        ''' Merging keeps only the upper-left cell's value.
        ''' </summary>
        Public Property MergeCells As Object
            Get
                Return If(GetFormat("MergeCells"), False)
            End Get
            Set(ByVal value As Object)
                If CBool(value) Then
                    For Each intCell In mobjSheet.CellsIn(mintArea)
                        If intCell(0) <> mintArea(0) OrElse intCell(1) <> mintArea(1) Then mobjSheet.SetCell(intCell(0), intCell(1), Nothing)
                    Next
                End If
                SetFormat("MergeCells", value)
            End Set
        End Property
        Public ReadOnly Property Font As Font
            Get
                Return New Font With {.mobjRange = Me, .mstrPrefix = "Font."}
            End Get
        End Property
        Public ReadOnly Property Interior As Interior
            Get
                Return New Interior With {.mobjRange = Me, .mstrPrefix = "Interior."}
            End Get
        End Property
        Public ReadOnly Property FormatConditions As FormatConditions
            Get
                Return New FormatConditions(Me)
            End Get
        End Property

        Public Function BorderAround(Optional ByVal LineStyle As Object = Nothing, Optional ByVal Weight As Object = Nothing, Optional ByVal ColorIndex As Object = Nothing, Optional ByVal Color As Object = Nothing) As Object
            ' ColorIndex and Color are ignored; only line style and weight are kept, as
            ' "style,weight", so a call with no arguments stores "1,2". Excel also colors the
            ' border.
            SetFormat("BorderAround", CInt(If(LineStyle, XlLineStyle.xlContinuous)) & "," & CInt(If(Weight, XlBorderWeight.xlThin)))
            Return True
        End Function

        ''' <summary>
        ''' Column width in characters of the Normal font, the first column's on read.
        ''' </summary>
        Public Property ColumnWidth As Object
            Get
                Return mobjSheet.ColWidth(mintArea(1))
            End Get
            Set(ByVal value As Object)
                For intCol As Integer = mintArea(1) To mintArea(3)
                    mobjSheet.mdicWidths(intCol) = CDbl(value)
                Next
            End Set
        End Property

        ''' <summary>
        ''' Row height in points, the first row's on read.
        ''' </summary>
        Public Property RowHeight As Object
            Get
                Return mobjSheet.RowHeight(mintArea(0))
            End Get
            Set(ByVal value As Object)
                For intRow As Integer = mintArea(0) To mintArea(2)
                    mobjSheet.mdicHeights(intRow) = CDbl(value)
                Next
            End Set
        End Property

        ''' <summary>
        ''' Position and size in points, from the column widths and row heights.
        ''' </summary>
        Public ReadOnly Property Left As Object
            Get
                Return Enumerable.Range(1, mintArea(1) - 1).Sum(Function(c) Worksheet.WidthPoints(mobjSheet.ColWidth(c)))
            End Get
        End Property
        Public ReadOnly Property Top As Object
            Get
                Return Enumerable.Range(1, mintArea(0) - 1).Sum(Function(r) mobjSheet.RowHeight(r))
            End Get
        End Property
        Public ReadOnly Property Width As Object
            Get
                Return Enumerable.Range(mintArea(1), mintArea(3) - mintArea(1) + 1).Sum(Function(c) Worksheet.WidthPoints(mobjSheet.ColWidth(c)))
            End Get
        End Property
        Public ReadOnly Property Height As Object
            Get
                Return Enumerable.Range(mintArea(0), mintArea(2) - mintArea(0) + 1).Sum(Function(r) mobjSheet.RowHeight(r))
            End Get
        End Property

        ''' <summary>
        ''' Each column of the range that holds text becomes as wide as its longest text.
        ''' </summary>
        Public Function AutoFit() As Object
            ' A column becomes as wide as the character count of its longest content written as
            ' invariant text, so 12345.5 gives 7; Excel measures the displayed text in its font
            ' and number format.
            For Each objColumn In mobjSheet.CellsIn(mintArea).GroupBy(Function(rc) rc(1))
                mobjSheet.mdicWidths(objColumn.Key) = objColumn.Max(Function(rc) Convert.ToString(mobjSheet.GetCell(rc(0), rc(1)), CultureInfo.InvariantCulture).Length)
            Next
            Return True
        End Function

        ''' <summary>
        ''' Empties the cells and drops their formats.
        ''' </summary>
        Public Function Clear() As Object
            For Each intCell In mobjSheet.CellsIn(mintArea)
                mobjSheet.SetCell(intCell(0), intCell(1), Nothing)
            Next
            ' Only formats lying wholly inside the range are dropped, so a format laid on B2:D4
            ' survives Clear on C3 and still covers C3 here; Excel clears the formats of exactly
            ' the cleared cells.
            mobjSheet.mlstFormats.RemoveAll(Function(fa) fa.intArea(0) >= mintArea(0) AndAlso fa.intArea(2) <= mintArea(2) AndAlso fa.intArea(1) >= mintArea(1) AndAlso fa.intArea(3) <= mintArea(3))
            Return True
        End Function

        ''' <summary>
        ''' Replaces What with Replacement inside every text cell of the range, whatever the case.
        ''' </summary>
        Public Function Replace(ByVal What As Object, ByVal Replacement As Object) As Boolean
            Dim strWhat As String = Convert.ToString(What, CultureInfo.InvariantCulture)
            If strWhat = "" Then Return False
            For Each intCell In mobjSheet.CellsIn(mintArea)
                Dim strText As String = Convert.ToString(mobjSheet.GetCell(intCell(0), intCell(1)), CultureInfo.InvariantCulture)
                If strText.IndexOf(strWhat, StringComparison.OrdinalIgnoreCase) >= 0 Then
                    mobjSheet.SetCell(intCell(0), intCell(1), Text.RegularExpressions.Regex.Replace(strText, Text.RegularExpressions.Regex.Escape(strWhat), CStr(Replacement).Replace("$", "$$"), Text.RegularExpressions.RegexOptions.IgnoreCase))
                End If
            Next
            Return True
        End Function

        ''' <summary>
        ''' Orders the rows of the range by up to three key columns, each ascending or descending;
        ''' with Header xlYes the first row stays in place. Numbers come before text, text ignores
        ''' case, and blanks go last.
        ''' </summary>
        Public Function Sort(Optional ByVal Key1 As Object = Nothing, Optional ByVal Order1 As Object = Nothing, Optional ByVal Key2 As Object = Nothing, Optional ByVal Type As Object = Nothing, Optional ByVal Order2 As Object = Nothing, Optional ByVal Key3 As Object = Nothing, Optional ByVal Order3 As Object = Nothing, Optional ByVal Header As Object = Nothing, Optional ByVal Orientation As Object = Nothing) As Object
            Dim objUsed As Range = mobjSheet.UsedRange
            ' Only xlYes keeps a first row out of the sort; xlGuess is treated as no header here,
            ' whereas Excel decides from the data whether the first row is a header.
            Dim intFirst As Integer = mintArea(0) + If(Header IsNot Nothing AndAlso CInt(Header) = XlYesNoGuess.xlYes, 1, 0)
            Dim intLast As Integer = Math.Min(mintArea(2), objUsed.mintArea(2))
            Dim intColFirst As Integer = mintArea(1)
            Dim intColLast As Integer = Math.Min(mintArea(3), objUsed.mintArea(3))
            If intLast <= intFirst Then Return True
            Dim lstKeys As New List(Of Integer())
            ' Keys must be Range objects here; Excel also takes a key given as text. Type and
            ' Orientation are ignored, so only rows are reordered, never columns.
            For Each objKey In {New Object() {Key1, Order1}, New Object() {Key2, Order2}, New Object() {Key3, Order3}}
                If objKey(0) IsNot Nothing Then lstKeys.Add({CType(objKey(0), Range).mintArea(1), If(objKey(1) Is Nothing, XlSortOrder.xlAscending, CInt(objKey(1)))})
            Next
            Dim lstRows As New List(Of Object())
            For intRow As Integer = intFirst To intLast
                Dim intThisRow As Integer = intRow
                lstRows.Add(Enumerable.Range(intColFirst, intColLast - intColFirst + 1).Select(Function(c) mobjSheet.GetCell(intThisRow, c)).ToArray)
            Next
            Dim lstSorted = lstRows.ToList
            lstSorted.Sort(Function(a, b)
                               For Each intKey In lstKeys
                                   Dim intResult As Integer = CompareCells(a(intKey(0) - intColFirst), b(intKey(0) - intColFirst), intKey(1) = XlSortOrder.xlDescending)
                                   If intResult <> 0 Then Return intResult
                               Next
                               Return lstRows.IndexOf(a).CompareTo(lstRows.IndexOf(b))
                           End Function)
            For intRow As Integer = 0 To lstSorted.Count - 1
                For intCol As Integer = 0 To intColLast - intColFirst
                    mobjSheet.SetCell(intFirst + intRow, intColFirst + intCol, lstSorted(intRow)(intCol))
                Next
            Next
            Return True
        End Function

        Private Shared Function CompareCells(ByVal a As Object, ByVal b As Object, ByVal pblnDescending As Boolean) As Integer
            If a Is Nothing OrElse b Is Nothing Then Return If(a Is Nothing, 1, 0) - If(b Is Nothing, 1, 0)
            Dim intResult As Integer
            If TypeOf a Is Double AndAlso TypeOf b Is Double Then
                intResult = CDbl(a).CompareTo(CDbl(b))
            ElseIf TypeOf a Is Double OrElse TypeOf b Is Double Then
                intResult = If(TypeOf a Is Double, -1, 1)
            Else
                intResult = String.Compare(CStr(a), CStr(b), StringComparison.OrdinalIgnoreCase)
            End If
            Return If(pblnDescending, -intResult, intResult)
        End Function
    End Class

    ''' <summary>
    ''' The conditional formats laid on a range; only data bars are made here.
    ''' </summary>
    Public Class FormatConditions
        Private mobjRange As Range

        Friend Sub New(ByVal pobjRange As Range)
            mobjRange = pobjRange
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                ' Counts only data bars laid on exactly this area; Excel's count covers every kind
                ' of conditional format on the range.
                Return mobjRange.mobjSheet.mlstFormats.Where(Function(fa) fa.strKey = "Databar" AndAlso fa.intArea.SequenceEqual(mobjRange.mintArea)).Count
            End Get
        End Property

        Public Function AddDatabar() As Object
            mobjRange.SetFormat("Databar", True)
            ' The returned Databar has no members here, so its bar color, bounds and direction
            ' can't be set as in Excel.
            Return New Databar
        End Function
    End Class

    Public Class Databar
    End Class

    Public Class Shapes
        Implements IEnumerable
        Private mobjSheet As Worksheet

        Friend Sub New(ByVal pobjSheet As Worksheet)
            mobjSheet = pobjSheet
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Object) As Shape
            Get
                Dim objShape = If(TypeOf Index Is String, mobjSheet.mlstShapes.Find(Function(sh) sh.Name = CStr(Index)), mobjSheet.mlstShapes.ElementAtOrDefault(CInt(Index) - 1))
                If objShape Is Nothing Then Throw Fail("The item with the specified name wasn't found.")
                Return objShape
            End Get
        End Property

        ''' <summary>
        ''' A new embedded chart, "Chart n", which becomes the active chart.
        ''' </summary>
        Public Function AddChart(Optional ByVal XlChartType As Object = Nothing, Optional ByVal Left As Object = Nothing, Optional ByVal Top As Object = Nothing, Optional ByVal Width As Object = Nothing, Optional ByVal Height As Object = Nothing) As Shape
            Dim objShape As Shape = NewShape("Chart", Left, Top, If(Width, 360.0), If(Height, 216.0))
            objShape.mobjChart = New Chart(objShape)
            ' Without a type the chart stays xlLine here; Excel draws its default chart type, a
            ' clustered column unless the user has changed it.
            If XlChartType IsNot Nothing Then objShape.mobjChart.ChartType = CType(XlChartType, XlChartType)
            objShape.Select()
            Return objShape
        End Function

        ''' <summary>
        ''' A picture of the file, which must exist; it is kept as its path.
        ''' </summary>
        Public Function AddPicture(ByVal Filename As String, ByVal LinkToFile As Object, ByVal SaveWithDocument As Object, ByVal Left As Single, ByVal Top As Single, ByVal Width As Single, ByVal Height As Single) As Shape
            If Not IO.File.Exists(Filename) Then Throw Fail("The specified file wasn't found.")
            ' LinkToFile and SaveWithDocument are ignored and nothing is embedded; a Width or
            ' Height of -1, which keeps the picture's own size in Excel, is stored as -1 here.
            Dim objShape As Shape = NewShape("Picture", Left, Top, Width, Height)
            objShape.mstrFile = IO.Path.GetFullPath(Filename)
            Return objShape
        End Function

        Private Function NewShape(ByVal pstrKind As String, ByVal Left As Object, ByVal Top As Object, ByVal Width As Object, ByVal Height As Object) As Shape
            mobjSheet.mintShapesMade += 1
            Dim objShape As New Shape With {.mobjSheet = mobjSheet, .Name = pstrKind & " " & mobjSheet.mintShapesMade,
                .Left = CSng(If(Left, 0)), .Top = CSng(If(Top, 0)), .Width = CSng(Width), .Height = CSng(Height)}
            mobjSheet.mlstShapes.Add(objShape)
            Return objShape
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mobjSheet.mlstShapes.GetEnumerator
        End Function
    End Class

    Public Class Shape
        Friend mobjSheet As Worksheet
        Friend mobjChart As Chart
        Friend mstrFile As String = ""
        Public Property Name As String
        Public Property Left As Single
        Public Property Top As Single
        Public Property Width As Single
        Public Property Height As Single

        Public ReadOnly Property Chart As Chart
            Get
                If mobjChart Is Nothing Then Throw Fail("This member can only be accessed for a chart object.")
                Return mobjChart
            End Get
        End Property

        ''' <summary>
        ''' Selecting a chart makes it the active chart.
        ''' </summary>
        Public Sub [Select](Optional ByVal Replace As Object = Nothing)
            If mobjChart IsNot Nothing Then mobjSheet.mobjBook.mobjActiveChart = mobjChart
        End Sub

        Public Sub Delete()
            mobjSheet.mlstShapes.Remove(Me)
            If mobjChart IsNot Nothing AndAlso mobjSheet.mobjBook.mobjActiveChart Is mobjChart Then mobjSheet.mobjBook.mobjActiveChart = Nothing
        End Sub

        Friend Function ToXml() As XElement
            Dim objElement As New XElement("shape", New XAttribute("name", Name), New XAttribute("file", mstrFile),
                New XAttribute("box", String.Join(",", {Left, Top, Width, Height}.Select(Function(s) s.ToString(CultureInfo.InvariantCulture)))))
            If mobjChart IsNot Nothing Then objElement.Add(mobjChart.ToXml)
            Return objElement
        End Function

        Friend Shared Function FromXml(ByVal pobjSheet As Worksheet, ByVal pobjElement As XElement) As Shape
            Dim sngBox() As Single = pobjElement.Attribute("box").Value.Split(","c).Select(Function(s) Single.Parse(s, CultureInfo.InvariantCulture)).ToArray
            Dim objShape As New Shape With {.mobjSheet = pobjSheet, .Name = pobjElement.Attribute("name").Value, .mstrFile = pobjElement.Attribute("file").Value,
                .Left = sngBox(0), .Top = sngBox(1), .Width = sngBox(2), .Height = sngBox(3)}
            If pobjElement.Element("chart") IsNot Nothing Then objShape.mobjChart = Chart.FromXml(objShape, pobjElement.Element("chart"))
            Return objShape
        End Function
    End Class

    ''' <summary>
    ''' A sheet's embedded charts, as many as there were when it was asked for.
    ''' </summary>
    Public Class ChartObjects
        Public Property Count As Integer
    End Class

    ''' <summary>
    ''' The frame of an embedded chart on its sheet.
    ''' </summary>
    Public Class ChartObject
        Friend mobjShape As Shape

        Friend Sub New(ByVal pobjShape As Shape)
            mobjShape = pobjShape
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return mobjShape.Name
            End Get
        End Property
        Public ReadOnly Property Chart As Chart
            Get
                Return mobjShape.Chart
            End Get
        End Property
        Public Function Activate() As Object
            mobjShape.Select()
            Return True
        End Function
        Public Function Delete() As Object
            mobjShape.Delete()
            Return True
        End Function
    End Class

    Public Class ChartTitle
        Public Property Text As String = ""
    End Class

    Public Class Series
        Public Property Name As String = ""
        Public Property Values As Object
        Public Property XValues As Object
    End Class

    Public Class SeriesCollection
        Friend mlstSeries As New List(Of Series)

        Public Function NewSeries() As Series
            Dim objSeries As New Series With {.Name = "Series" & (mlstSeries.Count + 1)}
            mlstSeries.Add(objSeries)
            Return objSeries
        End Function
    End Class

    Public Class Chart
        Friend mobjShape As Shape
        Friend mobjSeries As New SeriesCollection
        Public Property ChartType As XlChartType = XlChartType.xlLine
        Public Property ChartStyle As Object = 2
        Public ReadOnly Property ChartTitle As New ChartTitle
        Friend mintLayout As Integer = 0
        Friend mstrSource As String = ""

        Friend Sub New(ByVal pobjShape As Shape)
            mobjShape = pobjShape
        End Sub

        Public ReadOnly Property Parent As Object
            Get
                Return New ChartObject(mobjShape)
            End Get
        End Property

        ''' <summary>
        ''' The chart draws the range: one series for each column after the first, which holds
        ''' the categories.
        ''' </summary>
        Public Sub SetSourceData(ByVal Source As Range, Optional ByVal PlotBy As Object = Nothing)
            ' PlotBy is ignored, so each column after the first always becomes a series; for
            ' A1:C5, series come from B and C, named by B1 and C1, with values $B$2:$B$5 and
            ' $C$2:$C$5 and categories $A$2:$A$5.
            mstrSource = "'" & Source.mobjSheet.Name & "'!" & Source.Address
            mobjSeries.mlstSeries.Clear()
            Dim intArea() As Integer = Source.mintArea
            Dim strSheet As String = "='" & Source.mobjSheet.Name & "'!"
            For intCol As Integer = intArea(1) + If(intArea(3) > intArea(1), 1, 0) To intArea(3)
                Dim objSeries As Series = mobjSeries.NewSeries
                objSeries.Name = Convert.ToString(Source.mobjSheet.GetCell(intArea(0), intCol), CultureInfo.InvariantCulture)
                ' Values and XValues hold reference text here, such as ='Data'!$B$2:$B$5; reading
                ' Series.Values in Excel gives an array of the plotted numbers.
                objSeries.Values = strSheet & modExcel.Address({intArea(0) + 1, intCol, Math.Max(intArea(0) + 1, intArea(2)), intCol})
                If intArea(3) > intArea(1) Then objSeries.XValues = strSheet & modExcel.Address({intArea(0) + 1, intArea(1), Math.Max(intArea(0) + 1, intArea(2)), intArea(1)})
            Next
        End Sub

        ''' <summary>
        ''' The series collection, or one series by position.
        ''' </summary>
        Public Function SeriesCollection(Optional ByVal Index As Object = Nothing) As Object
            If Index Is Nothing Then Return mobjSeries
            Dim objSeries = mobjSeries.mlstSeries.ElementAtOrDefault(CInt(Index) - 1)
            If objSeries Is Nothing Then Throw Fail("Invalid Parameter")
            Return objSeries
        End Function

        Public Sub ApplyLayout(ByVal Layout As Integer, Optional ByVal ChartType As Object = Nothing)
            mintLayout = Layout
            If ChartType IsNot Nothing Then Me.ChartType = CType(ChartType, XlChartType)
        End Sub

        ''' <summary>
        ''' Drops the formats that differ from the chart style: this stand-in keeps none.
        ''' </summary>
        Public Sub ClearToMatchStyle()
        End Sub

        Public Sub Delete()
            mobjShape.Delete()
        End Sub

        Friend Function ToXml() As XElement
            Dim objElement As New XElement("chart", New XAttribute("type", CInt(ChartType)), New XAttribute("style", ChartStyle), New XAttribute("layout", mintLayout),
                New XAttribute("source", mstrSource), New XAttribute("title", ChartTitle.Text))
            For Each objSeries As Series In mobjSeries.mlstSeries
                objElement.Add(New XElement("series", New XAttribute("name", objSeries.Name), Encode("values", objSeries.Values), Encode("xvalues", objSeries.XValues)))
            Next
            Return objElement
        End Function

        Friend Shared Function FromXml(ByVal pobjShape As Shape, ByVal pobjElement As XElement) As Chart
            Dim objChart As New Chart(pobjShape) With {.ChartType = CType(CInt(pobjElement.Attribute("type").Value), XlChartType), .ChartStyle = CInt(pobjElement.Attribute("style").Value),
                .mintLayout = CInt(pobjElement.Attribute("layout").Value), .mstrSource = pobjElement.Attribute("source").Value}
            objChart.ChartTitle.Text = pobjElement.Attribute("title").Value
            For Each objElement As XElement In pobjElement.Elements("series")
                Dim objSeries As Series = objChart.mobjSeries.NewSeries
                objSeries.Name = objElement.Attribute("name").Value
                objSeries.Values = Decode(objElement.Element("values"))
                objSeries.XValues = Decode(objElement.Element("xvalues"))
            Next
            Return objChart
        End Function
    End Class

    Public Class PivotCaches
        Friend mlstCaches As New List(Of PivotCache)

        ''' <summary>
        ''' A cache of the source range; its first row holds the field names.
        ''' </summary>
        Public Function Add(ByVal SourceType As XlPivotTableSourceType, Optional ByVal SourceData As Object = Nothing) As PivotCache
            ' SourceData must be a Range here; Excel also takes an address given as text, which
            ' fails in this stub.
            Dim objCache As New PivotCache With {.mobjSource = CType(SourceData, Range)}
            mlstCaches.Add(objCache)
            Return objCache
        End Function
    End Class

    Public Class PivotCache
        Friend mobjSource As Range

        Public Function CreatePivotTable(ByVal TableDestination As Object, Optional ByVal TableName As Object = Nothing) As PivotTable
            ' TableDestination must be a Range here; Excel also accepts an address given as text.
            Dim objDest As Range = CType(TableDestination, Range)
            Dim strName As String = If(TableName Is Nothing, "PivotTable" & (objDest.mobjSheet.mlstPivots.Count + 1), CStr(TableName))
            If objDest.mobjSheet.mlstPivots.Exists(Function(pt) String.Equals(pt.Name, strName, StringComparison.OrdinalIgnoreCase)) Then Throw Fail("A PivotTable named " & strName & " already exists.")
            Dim objTable As New PivotTable(Me, objDest, strName)
            objDest.mobjSheet.mlstPivots.Add(objTable)
            Return objTable
        End Function
    End Class

    Public Class PivotTables
        Private mobjSheet As Worksheet

        Friend Sub New(ByVal pobjSheet As Worksheet)
            mobjSheet = pobjSheet
        End Sub

        Public Function Add(ByVal PivotCache As PivotCache, ByVal TableDestination As Object, Optional ByVal TableName As Object = Nothing) As PivotTable
            Return PivotCache.CreatePivotTable(TableDestination, TableName)
        End Function
    End Class

    Public Class PivotTable
        Friend mobjCache As PivotCache
        Friend mobjDest As Range
        Friend mlstFields As New List(Of PivotField)
        Friend mobjDataField As PivotField
        Public ReadOnly Property Name As String
        Public Property ManualUpdate As Boolean
        Public Property TableStyle2 As Object = "PivotStyleLight16"
        Public Property ShowTableStyleRowStripes As Boolean
        Public Property ShowTableStyleColumnStripes As Boolean
        Friend mintFormat As Integer = -1

        ''' <summary>
        ''' Each heading of the source's first row becomes a field; "Values" holds the data fields.
        ''' </summary>
        Friend Sub New(ByVal pobjCache As PivotCache, ByVal pobjDest As Range, ByVal pstrName As String)
            ' No report is written into the destination cells; Excel lays the pivot table out on
            ' the sheet, while here those cells keep what they held.
            mobjCache = pobjCache
            mobjDest = pobjDest
            Name = pstrName
            Dim intArea() As Integer = pobjCache.mobjSource.mintArea
            Dim objSheet As Worksheet = pobjCache.mobjSource.mobjSheet
            For intCol As Integer = intArea(1) To Math.Min(intArea(3), objSheet.UsedRange.mintArea(3))
                Dim objHeading As Object = objSheet.GetCell(intArea(0), intCol)
                If objHeading IsNot Nothing Then mlstFields.Add(New PivotField(Me, Convert.ToString(objHeading, CultureInfo.InvariantCulture)) With {.mintCol = intCol})
            Next
            mobjDataField = New PivotField(Me, "Values")
        End Sub

        Public ReadOnly Property DataPivotField As PivotField
            Get
                Return mobjDataField
            End Get
        End Property

        ''' <summary>
        ''' All fields, or one by name (a data field by its caption) or position.
        ''' </summary>
        Public Function PivotFields(Optional ByVal Index As Object = Nothing) As Object
            ' Gives a plain list of the source fields and added data fields, without the Values
            ' field; Excel gives its PivotFields collection.
            If Index Is Nothing Then Return mlstFields.ToList
            Dim objField As PivotField
            If TypeOf Index Is String Then
                objField = mlstFields.Find(Function(pf) String.Equals(pf.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
            Else
                objField = mlstFields.ElementAtOrDefault(CInt(Index) - 1)
            End If
            If objField Is Nothing Then Throw Fail("Unable to get the PivotFields property of the PivotTable class")
            Return objField
        End Function

        Public Sub Format(ByVal Format As XlPivotFormatType)
            mintFormat = Format
        End Sub

        ''' <summary>
        ''' Adds a data field of the source field, captioned and summed as given.
        ''' </summary>
        Public Function AddDataField(ByVal Field As Object, Optional ByVal Caption As Object = Nothing, Optional ByVal [Function] As Object = Nothing) As PivotField
            Dim objSource As PivotField = CType(Field, PivotField)
            If objSource.mobjSource IsNot Nothing Then Throw Fail("Unable to get the AddDataField property of the PivotTable class")
            Dim objFunction As XlConsolidationFunction = If([Function] Is Nothing, If(objSource.IsNumeric, XlConsolidationFunction.xlSum, XlConsolidationFunction.xlCount), CType([Function], XlConsolidationFunction))
            Dim strCaption As String = If(Caption Is Nothing, If(objFunction = XlConsolidationFunction.xlSum, "Sum of ", "Count of ") & objSource.Name, CStr(Caption))
            Dim objData As New PivotField(Me, strCaption) With {.mobjSource = objSource, .[Function] = objFunction}
            mlstFields.Add(objData)
            objData.Orientation = XlPivotFieldOrientation.xlDataField
            Return objData
        End Function

        Friend Function FieldsIn(ByVal pintOrientation As XlPivotFieldOrientation) As List(Of PivotField)
            Return mlstFields.Concat({mobjDataField}).Where(Function(pf) pf.mintOrientation = pintOrientation).OrderBy(Function(pf) pf.mintOrder).ToList
        End Function

        Friend Function ToXml() As XElement
            Dim objSource As Range = mobjCache.mobjSource
            Dim objElement As New XElement("pivot", New XAttribute("name", Name), New XAttribute("dest", mobjDest.Address),
                New XAttribute("sourceSheet", objSource.mobjSheet.Name), New XAttribute("source", objSource.Address),
                New XAttribute("format", mintFormat), New XAttribute("style", TableStyle2))
            For Each objField As PivotField In mlstFields.Concat({mobjDataField})
                objElement.Add(New XElement("field", New XAttribute("name", objField.Name), New XAttribute("source", If(objField.mobjSource Is Nothing, "", objField.mobjSource.Name)),
                    New XAttribute("orientation", CInt(objField.mintOrientation)), New XAttribute("order", objField.mintOrder), New XAttribute("function", CInt(objField.[Function])),
                    Encode("page", objField.CurrentPage), Encode("format", objField.NumberFormat)))
            Next
            Return objElement
        End Function

        Friend Shared Function FromXml(ByVal pobjSheet As Worksheet, ByVal pobjElement As XElement) As PivotTable
            Dim objSource As Range = pobjSheet.mobjBook.FindSheet(pobjElement.Attribute("sourceSheet").Value).Range(pobjElement.Attribute("source").Value)
            Dim objTable As New PivotTable(New PivotCache With {.mobjSource = objSource}, pobjSheet.Range(pobjElement.Attribute("dest").Value), pobjElement.Attribute("name").Value)
            objTable.mintFormat = CInt(pobjElement.Attribute("format").Value)
            objTable.TableStyle2 = pobjElement.Attribute("style").Value
            For Each objElement As XElement In pobjElement.Elements("field")
                Dim objField As PivotField
                If objElement.Attribute("source").Value <> "" Then
                    objField = New PivotField(objTable, objElement.Attribute("name").Value) With {.mobjSource = CType(objTable.PivotFields(objElement.Attribute("source").Value), PivotField)}
                    objTable.mlstFields.Add(objField)
                ElseIf objElement Is pobjElement.Elements("field").Last Then
                    objField = objTable.mobjDataField
                Else
                    objField = CType(objTable.PivotFields(objElement.Attribute("name").Value), PivotField)
                End If
                objField.mintOrientation = CType(CInt(objElement.Attribute("orientation").Value), XlPivotFieldOrientation)
                objField.mintOrder = CInt(objElement.Attribute("order").Value)
                objField.[Function] = CType(CInt(objElement.Attribute("function").Value), XlConsolidationFunction)
                objField.mobjPage = Decode(objElement.Element("page"))
                objField.NumberFormat = Decode(objElement.Element("format"))
            Next
            Return objTable
        End Function
    End Class

    Public Class PivotItem
        Public Property Name As String
        Public Property ShowDetail As Object = True
    End Class

    Public Class PivotField
        Friend mobjTable As PivotTable
        Friend mobjSource As PivotField
        Friend mintCol As Integer
        Friend mintOrientation As XlPivotFieldOrientation = XlPivotFieldOrientation.xlHidden
        Friend mintOrder As Integer
        Friend mobjPage As Object
        Private mstrName As String
        Private mblnSubtotals(12) As Boolean
        Private mlstItems As List(Of PivotItem)
        Public Property [Function] As XlConsolidationFunction = XlConsolidationFunction.xlSum
        Public Property NumberFormat As Object
        Public Property ShowDetail As Object = True

        Friend Sub New(ByVal pobjTable As PivotTable, ByVal pstrName As String)
            mobjTable = pobjTable
            mstrName = pstrName
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return mstrName
            End Get
        End Property

        ''' <summary>
        ''' A data field's caption is its name.
        ''' </summary>
        Public Property Caption As String
            Get
                Return mstrName
            End Get
            Set(ByVal value As String)
                mstrName = value
            End Set
        End Property

        ''' <summary>
        ''' True when every value under the field's heading is a number.
        ''' </summary>
        Friend Function IsNumeric() As Boolean
            Dim lstValues = Values()
            Return lstValues.Count > 0 AndAlso lstValues.All(Function(v) TypeOf v Is Double)
        End Function

        Private Function Values() As List(Of Object)
            Dim objSource As Range = mobjTable.mobjCache.mobjSource
            Dim intLast As Integer = Math.Min(objSource.mintArea(2), objSource.mobjSheet.UsedRange.mintArea(2))
            Return Enumerable.Range(objSource.mintArea(0) + 1, Math.Max(0, intLast - objSource.mintArea(0))).Select(Function(r) objSource.mobjSheet.GetCell(r, mintCol)).Where(Function(v) v IsNot Nothing).ToList
        End Function

        ''' <summary>
        ''' Placing a source field as a data field adds a data field for it, "Sum of" the field
        ''' when its values are numbers and "Count of" it otherwise; other placements move the
        ''' field itself to the end of that area.
        ''' </summary>
        Public Property Orientation As XlPivotFieldOrientation
            Get
                Return mintOrientation
            End Get
            Set(ByVal value As XlPivotFieldOrientation)
                If value = XlPivotFieldOrientation.xlDataField AndAlso mobjSource Is Nothing AndAlso Me IsNot mobjTable.mobjDataField Then
                    mobjTable.AddDataField(Me)
                    Return
                End If
                mintOrientation = value
                mintOrder = mobjTable.FieldsIn(value).Where(Function(pf) pf IsNot Me).Select(Function(pf) pf.mintOrder + 1).DefaultIfEmpty(0).Max
            End Set
        End Property

        ''' <summary>
        ''' The place, from 1, among the fields of the same area.
        ''' </summary>
        Public Property Position As Object
            Get
                Return mobjTable.FieldsIn(mintOrientation).IndexOf(Me) + 1
            End Get
            Set(ByVal value As Object)
                Dim lstFields = mobjTable.FieldsIn(mintOrientation)
                lstFields.Remove(Me)
                lstFields.Insert(Math.Max(0, Math.Min(CInt(value) - 1, lstFields.Count)), Me)
                For intOrder As Integer = 0 To lstFields.Count - 1
                    lstFields(intOrder).mintOrder = intOrder
                Next
            End Set
        End Property

        ''' <summary>
        ''' The page a page field shows: "(All)" or one of its items.
        ''' </summary>
        Public Property CurrentPage As Object
            Get
                Return If(mobjPage, "(All)")
            End Get
            Set(ByVal value As Object)
                Dim strPage As String = Convert.ToString(value, CultureInfo.InvariantCulture)
                If mintOrientation <> XlPivotFieldOrientation.xlPageField Then Throw Fail("Unable to set the CurrentPage property of the PivotField class")
                If strPage <> "(All)" AndAlso Not Items.Exists(Function(pi) String.Equals(pi.Name, strPage, StringComparison.OrdinalIgnoreCase)) Then Throw Fail("Unable to set the CurrentPage property of the PivotField class")
                mobjPage = If(strPage = "(All)", Nothing, strPage)
            End Set
        End Property

        Private Function Items() As List(Of PivotItem)
            If mlstItems Is Nothing Then
                mlstItems = Values.Select(Function(v) Convert.ToString(v, CultureInfo.InvariantCulture)).Distinct(StringComparer.OrdinalIgnoreCase).
                    OrderBy(Function(s) s, StringComparer.OrdinalIgnoreCase).Select(Function(s) New PivotItem With {.Name = s}).ToList
            End If
            Return mlstItems
        End Function

        ''' <summary>
        ''' The field's items, sorted, or one by position or name.
        ''' </summary>
        Public Function PivotItems(Optional ByVal Index As Object = Nothing) As Object
            If Index Is Nothing Then Return Items()
            Dim objItem = If(TypeOf Index Is String, Items.Find(Function(pi) pi.Name = CStr(Index)), Items.ElementAtOrDefault(CInt(Index) - 1))
            If objItem Is Nothing Then Throw Fail("Unable to get the PivotItems property of the PivotField class")
            Return objItem
        End Function

        ''' <summary>
        ''' The twelve subtotal switches (1 is Automatic); data fields have none.
        ''' </summary>
        Public Property Subtotals(Optional ByVal Index As Object = Nothing) As Object
            Get
                If Index Is Nothing Then Return mblnSubtotals.Skip(1).ToArray
                Return mblnSubtotals(CInt(Index))
            End Get
            Set(ByVal value As Object)
                If mintOrientation = XlPivotFieldOrientation.xlDataField Then Throw Fail("Unable to set the Subtotals property of the PivotField class")
                mblnSubtotals(CInt(Index)) = CBool(value)
            End Set
        End Property
    End Class
End Namespace

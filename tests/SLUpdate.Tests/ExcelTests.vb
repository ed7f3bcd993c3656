''' <summary>
''' Checks the spreadsheet wrapper clsSLExcel against the workbook files that Excel itself reads
''' back. xUnit makes a new instance for each test, and each instance gets its own random folder
''' under the temp path, so tests never share files. Most tests start from OpenWithData and call
''' wrapper methods. They then pass the object to CloseAndReopen, which saves and closes through
''' WBClose and opens the file in a separate Excel application, so the assertions see only what
''' reached the disk. Sheet numbers follow the created layout: 2 is Data and 3 is Report.
''' </summary>
Public Class ExcelTests
    ''' <summary>
    ''' A random name gives each instance a fresh folder, so no workbook from an earlier run can
    ''' block the copy checks.
    ''' </summary>
    Private ReadOnly mstrFolder As String = Path.Combine(Path.GetTempPath, Path.GetRandomFileName)

    Public Sub New()
        Directory.CreateDirectory(mstrFolder)
    End Sub

    ''' <summary>
    ''' A created and opened workbook, with a small table on the Data tab from row 4.
    ''' </summary>
    Private Function OpenWithData(Optional ByVal pstrName As String = "Book.xlsx") As clsSLExcel
        ' The workbook must be created before it can be opened, and each step passes strError as
        ' the assertion message so a failure shows the wrapper's reason.
        Dim objExcel As New clsSLExcel With {.strPathFile = Path.Combine(mstrFolder, pstrName)}
        Assert.True(objExcel.CreateSpreadsheet(), objExcel.strError)
        Assert.True(objExcel.OpenSpreadsheet(), objExcel.strError)
        ' Later writes go to the second sheet, Data, which this call selects.
        Assert.True(objExcel.WSOpen(2, "Data"))
        ' Five rows of three values: a header row and four data rows.
        Dim strRows(,) As String = {{"Region", "Product", "Amount"}, {"West", "Pens", "30"}, {"East", "Ink", "10"}, {"West", "Ink", "20"}, {"North", "Pads", "40"}}
        For intRow As Integer = 0 To 4
            For intCol As Integer = 0 To 2
                ' The offsets put the header on row 4 and the data on rows 5 to 8, in columns A to
                ' C; for example strRows(1, 1) = "Pens" goes to column 2, row 5, which is B5.
                objExcel.WSValueCR(intCol + 1, intRow + 4, strRows(intRow, intCol))
            Next
        Next
        Return objExcel
    End Function

    ''' <summary>
    ''' Closes through clsSLExcel and reads the saved file back with a new Excel instance.
    ''' </summary>
    Private Function CloseAndReopen(ByVal pobjExcel As clsSLExcel) As Excel.Workbook
        ' The save must succeed before the file is reopened, or the second Excel would read an old
        ' file or none.
        Assert.True(pobjExcel.WBClose(pobjExcel.strPathFile), pobjExcel.strError)
        Return New Excel.Application().Workbooks.Open(pobjExcel.strPathFile)
    End Function

    Private Function Sheet(ByVal pobjBook As Excel.Workbook, ByVal pstrName As String) As Excel.Worksheet
        ' Sheets are looked up by name, so a test fails here if the wrapper did not create or keep
        ' that sheet.
        Return CType(pobjBook.Sheets(pstrName), Excel.Worksheet)
    End Function

    <Fact>
    Public Sub CreateSpreadsheetSavesTheControlDataAndReportTabs()
        Dim objExcel As New clsSLExcel With {.strPathFile = Path.Combine(mstrFolder, "New.xlsx")}
        Assert.True(objExcel.CreateSpreadsheet())
        Dim objBook = New Excel.Application().Workbooks.Open(gstrPathFile)
        ' The new workbook must hold exactly these three sheets, in this order.
        Assert.Equal({"Control", "Data", "Report"}, objBook.Sheets.Cast(Of Excel.Worksheet).Select(Function(ws) ws.Name))
    End Sub

    <Fact>
    Public Sub CopySpreadsheetOpensTheCopyAndRefusesAnExistingTargetOrAMissingSource()
        Dim objTemplate = OpenWithData("Template.xlsx")
        ' The template is closed so its file can serve as the copy source.
        objTemplate.WBClose(objTemplate.strPathFile)
        Dim objExcel As New clsSLExcel With {.strPathFile = Path.Combine(mstrFolder, "Copy.xlsx")}
        Assert.True(objExcel.CopySpreadsheet(objTemplate.strPathFile), objExcel.strError)
        ' B5 holds "Pens" from OpenWithData, which shows the copy was opened and its Data sheet
        ' can be read at once.
        Assert.Equal("Pens", objExcel.getWSValue(2, "5", "B"))
        ' Copy.xlsx now exists, so the same copy is refused and strError starts with the expected
        ' text.
        Assert.False(objExcel.CopySpreadsheet(objTemplate.strPathFile))
        Assert.StartsWith("Could not copy source.", objExcel.strError)
        Assert.False(objExcel.CopySpreadsheet(Path.Combine(mstrFolder, "Missing.xlsx")))
        Assert.Equal("File doesn't exist, cannot copy it.", objExcel.strError)
    End Sub

    <Fact>
    Public Sub OpenSpreadsheetAddsItsStylesWhichAWorkbookHoldsOnce()
        Dim objExcel = OpenWithData()
        objExcel.WSValue("E4", "Total", "StyleH")
        ' The test expects these arguments to give E5 StyleBold and right alignment.
        objExcel.WSValueCRa(5, 5, "100", 1, True)
        Dim objBook = CloseAndReopen(objExcel)
        ' The saved workbook must list exactly these four styles, in this order.
        Assert.Equal({"StyleH", "StyleC", "StyleR", "StyleBold"}, objBook.Styles.Cast(Of Excel.Style).Select(Function(st) st.Name))
        Assert.Equal(True, objBook.Styles("StyleH").Font.Bold)
        Assert.Equal(CInt(Excel.XlPattern.xlPatternSolid), objBook.Styles("StyleC").Interior.Pattern)
        Assert.Equal("StyleH", Sheet(objBook, "Data").Range("E4").Style)
        Assert.Equal("StyleBold", Sheet(objBook, "Data").Range("E5").Style)
        Assert.Equal(CInt(Excel.XlHAlign.xlHAlignRight), Sheet(objBook, "Data").Range("E5").HorizontalAlignment)

        ' Reopened, the workbook already holds the styles: Excel's error is kept, and it opens.
        Dim objAgain As New clsSLExcel With {.strPathFile = objExcel.strPathFile}
        Assert.True(objAgain.OpenSpreadsheet())
        Assert.StartsWith("Excel Error:", objAgain.strError)
        ' Despite the error text, the open workbook can be used and E4 reads back.
        Assert.Equal("Total", objAgain.getWSValue(2, "4", "E"))

        ' Closed, the same object opens the workbook again in a new Excel.
        Assert.True(objAgain.WBClose(objAgain.strPathFile))
        ' After WBClose, the error text from the earlier open does not stop a new open on the same
        ' object.
        Assert.True(objAgain.OpenSpreadsheet(), objAgain.strError)
        Assert.Equal("Total", objAgain.getWSValue(2, "4", "E"))
    End Sub

    <Fact>
    Public Sub ValuesWrittenReadBackByLetterOrNumberAndSaveWithTheirFormats()
        Dim objExcel = OpenWithData()
        objExcel.WSValue("D5", "12.5", "StyleR", "#,##0.00")
        objExcel.WSFormulaCR(4, 6, "=C5+C6")
        ' A column can be given as a number string or as a letter: "1" is A, so A5 gives "West",
        ' and "4" is D.
        Assert.Equal("West", objExcel.getWSValue(2, "5", "1"))
        Assert.Equal("12.5", objExcel.getWSValue(2, "5", "D"))
        ' A formula reads back as its text, not its result.
        Assert.Equal("=C5+C6", objExcel.getWSValue(2, "6", "4"))
        ' Row 9 lies below the table on rows 4 to 8, so the empty cell reads as Nothing.
        Assert.Null(objExcel.getWSValue(2, "9", "A"))
        Dim objData = Sheet(CloseAndReopen(objExcel), "Data")
        ' Although it was written as the string "12.5", the saved cell holds the number 12.5 and
        ' keeps its number format.
        Assert.Equal(12.5, objData.Range("D5").Value)
        Assert.Equal("#,##0.00", objData.Range("D5").NumberFormat)
        ' The absolute form with dollar signs addresses the same cell as C4.
        Assert.Equal("Amount", objData.Range("$C$4").Value)
    End Sub

    <Fact>
    Public Sub FindWSValueFindsARowBelowOrAboveTheStartRow()
        Dim objExcel = OpenWithData()
        ' Sorting only C4:C8 by C5 in ascending order turns the amounts 30, 10, 20, 40 into 10,
        ' 20, 30, 40 on rows 5 to 8; columns A and B stay as they were.
        objExcel.WSSort("C4:C8", "C5")
        ' A search of column 3 from row 4 finds "30" below the start, on row 7, and returns the
        ' row as a string.
        Assert.Equal("7", objExcel.findWSValue("30", 2, "3", 4))
        ' "10" sits on row 5, above start row 7, and is still found.
        Assert.Equal("5", objExcel.findWSValue("10", 2, "3", 7))
        ' A value that is not in the column gives "0".
        Assert.Equal("0", objExcel.findWSValue("15", 2, "3", 7))
    End Sub

    <Fact>
    Public Sub ColumnLettersAreExcelsUpToJZ()
        Dim objExcel As New clsSLExcel
        ' Column 28 is 26 + 2, so the first letter is A and the second is B; strExcelColRow
        ' returns an absolute address.
        Assert.Equal("$AB$5", objExcel.strExcelColRow("5", "28"))
        Assert.Equal("$Z$1", objExcel.strExcelColRow("1", "26"))
        ' 286 is 10 × 26 + 26, so the letters are J and then Z.
        Assert.Equal("JZ", objExcel.strExcelCol("286"))
        ' Past JZ, the test expects the letters to start again at A.
        Assert.Equal("A", objExcel.strExcelCol("287"))
        ' A negative column gives the plain address A1, without dollar signs.
        Assert.Equal("A1", objExcel.strExcelColRow("1", "-3"))
        Assert.Equal(3, objExcel.intExcelCol("C"))
        Assert.Equal(1, objExcel.intExcelCol("AA"))
    End Sub

    <Fact>
    Public Sub SortOrdersTheDataRowsAndKeepsTheHeader()
        Dim objExcel = OpenWithData()
        ' An ascending sort by A, then B, then C over A4:C8 keeps row 4 as the header, giving
        ' East, North and then the two West rows ordered by product, Ink before Pens.
        objExcel.WSSort("A4:C8", "A5", "B5", "C5")
        Assert.Equal({"Region", "East", "North", "West", "West"}, Enumerable.Range(4, 5).Select(Function(r) objExcel.getWSValue(2, r, "A")))
        Assert.Equal({"Ink", "Pens"}, {objExcel.getWSValue(2, "7", "B"), objExcel.getWSValue(2, "8", "B")})
        ' A descending sort by C puts the amounts 40, 30, 20, 10 under the header.
        objExcel.WSSortDesc("A4:C8", "C5", "A5", "B5")
        Assert.Equal({"Amount", "40", "30", "20", "10"}, Enumerable.Range(4, 5).Select(Function(r) objExcel.getWSValue(2, r, "C")))
    End Sub

    <Fact>
    Public Sub PTUpdatePlacesThePageRowColumnAndDataFields()
        Dim objExcel = OpenWithData()
        objExcel.WSOpen(3, "Report")
        ' Creates a pivot table on sheet 3 at A3 over the data on sheet 2; the test expects it to
        ' be named PT_Report.
        objExcel.PTCreate(3, "A3", 2)
        objExcel.strPageField(0) = "Region"
        objExcel.strRowField(0) = "Product"
        ' "Nowhere" is not a header in the data; the test still expects the other fields to be
        ' placed and the workbook to save.
        objExcel.strColField(0) = "Nowhere"
        objExcel.strDataField(0) = "Amount"
        objExcel.strDataFieldCalc(0) = "Avg"
        objExcel.strDataFieldFormat(0) = "0.0"
        ' Index 0 selects the first entry of each field array set above.
        objExcel.PTUpdate(0)
        Dim objTable = CType(Sheet(CloseAndReopen(objExcel), "Report").PivotTables("PT_Report"), Excel.PivotTable)
        Assert.Equal(Excel.XlPivotFieldOrientation.xlPageField, objTable.PivotFields("Region").Orientation)
        Assert.Equal(Excel.XlPivotFieldOrientation.xlRowField, objTable.PivotFields("Product").Orientation)
        ' The data field is named from its source and its calculation, "Amount (Avg)"; "Avg"
        ' becomes the average function and "0.0" becomes its number format.
        Dim objData = objTable.PivotFields("Amount (Avg)")
        Assert.Equal(Excel.XlPivotFieldOrientation.xlDataField, objData.Orientation)
        Assert.Equal(Excel.XlConsolidationFunction.xlAverage, objData.Function)
        Assert.Equal("0.0", objData.NumberFormat)
    End Sub

    <Fact>
    Public Sub PCCreateAddsAPivotTableAndItsPieChart()
        Dim objExcel = OpenWithData()
        objExcel.WSOpen(3, "Report")
        ' The extra numbers match the table's bounds: columns 1 to 3, rows 4 to 8.
        objExcel.PTCreate(3, "H3", 2, 1, 4, 3, 8)
        ' PCCreate builds its own pivot table, named PivotTableAmount after the data field, with
        ' Region as rows and Amount summed, plus a 3D pie chart whose title names both.
        objExcel.PCCreate(3, "A5", 2, "Amount", "Region")
        Dim objReport = Sheet(CloseAndReopen(objExcel), "Report")
        Dim objTable = CType(objReport.PivotTables("PivotTableAmount"), Excel.PivotTable)
        Assert.Equal(Excel.XlPivotFieldOrientation.xlRowField, objTable.PivotFields("Region").Orientation)
        Assert.Equal(Excel.XlConsolidationFunction.xlSum, objTable.PivotFields("Sum of Amount").Function)
        Dim objChart As Excel.Chart = objReport.ChartObjects("Chart 1").Chart
        Assert.Equal(Excel.XlChartType.xl3DPie, objChart.ChartType)
        Assert.Equal("Total Amount by Region", objChart.ChartTitle.Text)
    End Sub

    <Fact>
    Public Sub WSChartDrawsTheRangeAndWSClearEmptiesTheSheet()
        Dim objExcel = OpenWithData()
        ' Each WSChart call adds a chart object, named Chart 1 and Chart 2 in order.
        objExcel.WSChart("B4:C8", "PIE")
        objExcel.WSChart("B4:C8", "LINE")
        Dim objData = Sheet(CloseAndReopen(objExcel), "Data")
        Dim objPie As Excel.Chart = objData.ChartObjects("Chart 1").Chart
        Assert.Equal(Excel.XlChartType.xl3DPie, objPie.ChartType)
        ' The pie series takes its values from the range's second column below the header, C5 to
        ' C8.
        Assert.Equal("='Data'!$C$5:$C$8", CType(objPie.SeriesCollection(1), Excel.Series).Values)
        Assert.Equal(Excel.XlChartType.xlLine, CType(objData.ChartObjects("Chart 2"), Excel.ChartObject).Chart.ChartType)

        ' CloseAndReopen has closed the wrapper's workbook, so a new wrapper opens the saved file
        ' for the clear.
        objExcel = New clsSLExcel With {.strPathFile = objExcel.strPathFile}
        objExcel.OpenSpreadsheet()
        objExcel.WSOpen(2, "Data")
        objExcel.WSClear()
        objData = Sheet(CloseAndReopen(objExcel), "Data")
        ' WSClear removes the cell values and every shape, including both charts.
        Assert.Null(objData.Range("A5").Value)
        Assert.Empty(objData.Shapes)
    End Sub

    <Fact>
    Public Sub PageSetupAndLayoutAreSavedWithTheSheet()
        Dim objExcel = OpenWithData()
        objExcel.WSPageSetup()
        ' Margins are given in inches and read back in points at 72 per inch, so 0.5 gives 36 and
        ' 1 gives 72.
        objExcel.WSPageSetupMargin(0.5, 0.5, 1, 1)
        ' Columns 1 and 2 are autofit to their contents, which gives the widths checked below.
        objExcel.WSColAutofit(1, 2)
        objExcel.WSColWidth("C:C", 20)
        objExcel.WSColMerge("D4:E4")
        Dim objData = Sheet(CloseAndReopen(objExcel), "Data")
        Assert.Equal(CInt(Excel.XlPageOrientation.xlLandscape), objData.PageSetup.Orientation)
        Assert.Equal(100, objData.PageSetup.FitToPagesTall)
        Assert.Equal(36.0, objData.PageSetup.LeftMargin)
        Assert.Equal(72.0, objData.PageSetup.BottomMargin)
        Assert.Equal(6.0, objData.Range("A1").ColumnWidth)
        Assert.Equal(7.0, objData.Range("B1").ColumnWidth)
        Assert.Equal(20.0, objData.Range("C1").ColumnWidth)
        Assert.Equal(True, objData.Range("D4").MergeCells)
    End Sub

    <Fact>
    Public Sub PicturesAreSizedToTheirCell()
        Dim strImage As String = Path.Combine(mstrFolder, "Code.png")
        ' An 8 by 8 PNG is enough, because only the picture's placement is checked.
        Using objImage As New Drawing.Bitmap(8, 8)
            objImage.Save(strImage, Drawing.Imaging.ImageFormat.Png)
        End Using
        Dim objExcel = OpenWithData()
        ' Row 3 is set to 30 points so the picture heights can be checked against the cell.
        objExcel.WSRowHeight("3:3", 30)
        objExcel.WSValueCRbarcode(strImage, 2, 3, 4)
        ' A missing image file throws FileNotFoundException rather than setting strError.
        Assert.Throws(Of FileNotFoundException)(Sub() objExcel.WSValueCRbarcode(Path.Combine(mstrFolder, "None.png"), 2, 3, 4))
        ' An X position of 0 is the cell's left edge; a width of 0 is the cell's width.
        objExcel.WSValueCRlogo(strImage, 2, 3, 0, 2, 20, 4, 0)
        Dim objShapes = Sheet(CloseAndReopen(objExcel), "Data").Shapes
        ' The first picture has left 48, the left edge of column B, with width 48, top 30 (rows 1
        ' and 2 at 15 points each) and height 26 inside the 30-point row.
        Assert.Equal({48.0F, 30.0F, 48.0F, 26.0F}, {objShapes(1).Left, objShapes(1).Top, objShapes(1).Width, objShapes(1).Height})
        ' With a Y offset of 2, the logo sits at top 32; a width of 0 took the cell's 48 points,
        ' and its height is 16.
        Assert.Equal({48.0F, 32.0F, 48.0F, 16.0F}, {objShapes(2).Left, objShapes(2).Top, objShapes(2).Width, objShapes(2).Height})
    End Sub

    <Fact>
    Public Sub WBHideSavesAndKeepsTheWorkbookOpenForWSOpenByName()
        Dim objExcel = OpenWithData()
        ' WBHide saves the workbook while the wrapper keeps it open, so a second Excel can already
        ' read row 8.
        Assert.True(objExcel.WBHide(objExcel.strPathFile))
        Assert.Equal("North", Sheet(New Excel.Application().Workbooks.Open(objExcel.strPathFile), "Data").Range("A8").Value)
        ' Opening by name selects an existing sheet, while the unknown name Notes is added after
        ' the others.
        objExcel.WSOpen("Data")
        objExcel.WSOpen("Notes")
        Dim objBook = CloseAndReopen(objExcel)
        Assert.Equal({"Control", "Data", "Report", "Notes"}, objBook.Sheets.Cast(Of Excel.Worksheet).Select(Function(ws) ws.Name))
    End Sub

    <Fact>
    Public Sub WSCondFormatColLaysADataBarOnTheRange()
        Dim objExcel = OpenWithData()
        ' A data bar from 0 to 100 over B5:B10 reaches past the table, and no error is recorded.
        objExcel.WSCondFormatCol("B5:B10", "0", "100")
        Assert.Equal("", objExcel.strError)
        ' After saving, exactly one format condition covers the range.
        Assert.Equal(1, Sheet(CloseAndReopen(objExcel), "Data").Range("B5:B10").FormatConditions.Count)
    End Sub

    <Fact>
    Public Sub WSDeleteRemovesTheNamedSheetAndKeepsTheErrorForAMissingOne()
        Dim objExcel = OpenWithData()
        objExcel.WSAdd("Extra")
        objExcel.WSDelete("Extra")
        ' A delete that succeeds leaves strError empty.
        Assert.Equal("", objExcel.strError)
        objExcel.WSDelete("NoSuchSheet")
        ' A missing sheet records an error instead of throwing.
        Assert.NotEqual("", objExcel.strError)
        ' Extra is gone and the first three sheets remain.
        Assert.Equal({"Control", "Data", "Report"}, CloseAndReopen(objExcel).Sheets.Cast(Of Excel.Worksheet).Select(Function(ws) ws.Name))
    End Sub
End Class

' Stand-in for the SpreadsheetLight library, written for Eclats on ClosedXML 0.105.1.
' It holds only the members that Eclats calls, with the behaviour its callers need.
' Rows and columns are 1-based, as in ClosedXML.

Namespace Global.SpreadsheetLight

    Public Class SLDocument

        Public Const DefaultFirstSheetName As String = "Sheet1"

        Private ReadOnly wb As XLWorkbook
        ' ClosedXML keeps reading from the stream it was opened on, so it lives as long as wb.
        Private ReadOnly source As MemoryStream
        ' The selected worksheet, the one every cell member works on.
        Private ws As IXLWorksheet

        ''' <summary>A new workbook with one worksheet, "Sheet1", selected.</summary>
        Public Sub New()
            wb = New XLWorkbook()
            ws = wb.AddWorksheet(DefaultFirstSheetName)
        End Sub

        ''' <summary>
        ''' Opens an xlsx file, whatever its extension. The file is read into memory, so it is not
        ''' kept locked. The sheet saved as the active tab is selected, else the first one.
        ''' </summary>
        Public Sub New(path As String)
            If Not File.Exists(path) Then
                Throw New FileNotFoundException("Could not find file '" & path & "'.", path)
            End If
            source = New MemoryStream(File.ReadAllBytes(path))
            wb = New XLWorkbook(source)
            ws = wb.Worksheets.FirstOrDefault(Function(w) w.TabActive)
            If ws Is Nothing Then ws = wb.Worksheet(1)
        End Sub

        ' ---- Worksheets ----

        Public Function GetSheetNames() As List(Of String)
            Return wb.Worksheets.OrderBy(Function(w) w.Position).Select(Function(w) w.Name).ToList()
        End Function

        Private Function FindSheet(name As String) As IXLWorksheet
            Return wb.Worksheets.FirstOrDefault(Function(w) String.Equals(w.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function

        Private Shared Function IsValidSheetName(name As String) As Boolean
            Return Not String.IsNullOrEmpty(name) AndAlso name.Length <= 31 AndAlso
                name.IndexOfAny(New Char() {"\"c, "/"c, "?"c, "*"c, "["c, "]"c}) < 0
        End Function

        ''' <summary>Selects a worksheet by name, ignoring case. False, and no change, if absent.</summary>
        Public Function SelectWorksheet(name As String) As Boolean
            Dim sheet = FindSheet(name)
            If sheet Is Nothing Then Return False
            ws = sheet
            Return True
        End Function

        ''' <summary>Adds a worksheet at the end and selects it. False on a bad or existing name.</summary>
        Public Function AddWorksheet(name As String) As Boolean
            If Not IsValidSheetName(name) OrElse FindSheet(name) IsNot Nothing Then Return False
            Try
                ws = wb.AddWorksheet(name)
            Catch
                Return False
            End Try
            Return True
        End Function

        Public Function RenameWorksheet(oldName As String, newName As String) As Boolean
            Dim sheet = FindSheet(oldName)
            If sheet Is Nothing OrElse Not IsValidSheetName(newName) Then Return False
            Dim other = FindSheet(newName)
            If other IsNot Nothing AndAlso other IsNot sheet Then Return False
            Try
                sheet.Name = newName
            Catch
                Return False
            End Try
            Return True
        End Function

        ''' <summary>Deletes a worksheet. False if it is absent or is the selected one.</summary>
        Public Function DeleteWorksheet(name As String) As Boolean
            Dim sheet = FindSheet(name)
            If sheet Is Nothing OrElse sheet Is ws Then Return False
            sheet.Delete()
            Return True
        End Function

        ' ---- Saving ----

        ''' <summary>
        ''' Writes xlsx bytes to the path whatever its extension (ClosedXML refuses ".csv" names,
        ''' hence the MemoryStream), overwriting it. The selected sheet is stored as the active tab.
        ''' </summary>
        Public Sub SaveAs(path As String)
            For Each w In wb.Worksheets
                w.TabSelected = (w Is ws)
            Next
            ws.TabActive = True
            Using ms As New MemoryStream()
                wb.SaveAs(ms)
                File.WriteAllBytes(path, ms.ToArray())
            End Using
        End Sub

        Public Sub CloseWithoutSaving()
            wb.Dispose()
            If source IsNot Nothing Then source.Dispose()
        End Sub

        ' ---- Cells ----

        Private Shared Function InRange(row As Integer, col As Integer) As Boolean
            Return row >= 1 AndAlso row <= XLHelper.MaxRowNumber AndAlso col >= 1 AndAlso col <= XLHelper.MaxColumnNumber
        End Function

        ' The value of a cell; for a formula, the value cached in the file.
        Private Function CellValue(row As Integer, col As Integer) As XLCellValue
            Dim cell = ws.Cell(row, col)
            If cell.HasFormula Then Return cell.CachedValue
            Return cell.Value
        End Function

        ''' <summary>
        ''' The cell as text: "" when empty or out of range, numbers in invariant culture ("3.5"),
        ''' dates as their serial number, booleans as "1" or "0".
        ''' </summary>
        Public Function GetCellValueAsString(row As Integer, col As Integer) As String
            If Not InRange(row, col) Then Return ""
            Dim v = CellValue(row, col)
            Select Case v.Type
                Case XLDataType.Blank
                    Return ""
                Case XLDataType.Text
                    Return v.GetText()
                Case XLDataType.Number
                    Return v.GetNumber().ToString(CultureInfo.InvariantCulture)
                Case XLDataType.Boolean
                    Return If(v.GetBoolean(), "1", "0")
                Case XLDataType.DateTime
                    Return v.GetDateTime().ToOADate().ToString(CultureInfo.InvariantCulture)
                Case XLDataType.TimeSpan
                    Return v.GetTimeSpan().TotalDays.ToString(CultureInfo.InvariantCulture)
                Case Else
                    Return v.ToString()
            End Select
        End Function

        ''' <summary>The cell as a number; 0 for text, empty or out of range.</summary>
        Public Function GetCellValueAsDouble(row As Integer, col As Integer) As Double
            If Not InRange(row, col) Then Return 0
            Dim v = CellValue(row, col)
            Select Case v.Type
                Case XLDataType.Number
                    Return v.GetNumber()
                Case XLDataType.Boolean
                    Return If(v.GetBoolean(), 1, 0)
                Case XLDataType.DateTime
                    Return v.GetDateTime().ToOADate()
                Case XLDataType.TimeSpan
                    Return v.GetTimeSpan().TotalDays
                Case Else
                    Return 0
            End Select
        End Function

        ''' <summary>The formula of the cell, or "" if it has none.</summary>
        Public Function GetCellFormula(row As Integer, col As Integer) As String
            If Not InRange(row, col) Then Return ""
            Dim cell = ws.Cell(row, col)
            If Not cell.HasFormula Then Return ""
            Return cell.FormulaA1
        End Function

        ''' <summary>
        ''' Stores text. "" clears the value and keeps the style; a leading "'" is dropped and the
        ''' rest stored as text.
        ''' </summary>
        Public Function SetCellValue(row As Integer, col As Integer, value As String) As Boolean
            If Not InRange(row, col) Then Return False
            Dim cell = ws.Cell(row, col)
            If String.IsNullOrEmpty(value) Then
                cell.Value = Blank.Value
            Else
                If value.StartsWith("'") Then value = value.Substring(1)
                cell.Value = value
            End If
            Return True
        End Function

        Public Function SetCellValue(row As Integer, col As Integer, value As Double) As Boolean
            If Not InRange(row, col) Then Return False
            ws.Cell(row, col).Value = value
            Return True
        End Function

        Public Function SetCellValue(row As Integer, col As Integer, value As Long) As Boolean
            If Not InRange(row, col) Then Return False
            ws.Cell(row, col).Value = CDbl(value)
            Return True
        End Function

        ' ---- Styles ----

        Public Function CreateStyle() As SLStyle
            Return New SLStyle()
        End Function

        ''' <summary>
        ''' A copy of the cell's style, independent of the cell and of this document (the default
        ''' style for a cell never written).
        ''' </summary>
        Public Function GetCellStyle(row As Integer, col As Integer) As SLStyle
            If Not InRange(row, col) Then Return New SLStyle()
            Return New SLStyle(ws.Cell(row, col).Style)
        End Function

        Public Function SetCellStyle(row As Integer, col As Integer, style As SLStyle) As Boolean
            If style Is Nothing OrElse Not InRange(row, col) Then Return False
            ws.Cell(row, col).Style = style.XStyle
            Return True
        End Function

        ' ---- Sizes and active cell ----

        ''' <summary>Column width in characters.</summary>
        Public Function GetColumnWidth(col As Integer) As Double
            Return ws.Column(col).Width
        End Function

        Public Function SetColumnWidth(col As Integer, width As Double) As Boolean
            ws.Column(col).Width = width
            Return True
        End Function

        ''' <summary>Row height in points.</summary>
        Public Function SetRowHeight(row As Integer, height As Double) As Boolean
            ws.Row(row).Height = height
            Return True
        End Function

        ''' <summary>
        ''' Height of a row, or the default height. Eclats passes unit 3 (points), the only unit
        ''' handled: the height is in points whatever the unit.
        ''' </summary>
        Public Function GetHeight(unit As Integer, row As Integer) As Double
            Return ws.Row(row).Height
        End Function

        Public Function SetActiveCell(cellReference As String) As Boolean
            Try
                ws.Cell(cellReference).SetActive()
            Catch
                Return False
            End Try
            Return True
        End Function

        ' ---- Rows and columns ----

        ''' <summary>Deletes count rows from startRow, moving those below up. count 0 does nothing.</summary>
        Public Function DeleteRow(startRow As Integer, count As Integer) As Boolean
            If count < 1 Then Return False
            ws.Rows(startRow, startRow + count - 1).Delete()
            Return True
        End Function

        ''' <summary>Deletes count columns from startCol, moving those on the right to the left.</summary>
        Public Function DeleteColumn(startCol As Integer, count As Integer) As Boolean
            If count < 1 Then Return False
            ws.Columns(startCol, startCol + count - 1).Delete()
            Return True
        End Function

        ''' <summary>Inserts count empty columns before startCol, moving the others to the right.</summary>
        Public Function InsertColumn(startCol As Integer, count As Integer) As Boolean
            If count < 1 Then Return False
            ws.Column(startCol).InsertColumnsBefore(count)
            Return True
        End Function

        ''' <summary>Copies the values, styles and width of column fromCol onto column toCol.</summary>
        Public Function CopyColumn(fromCol As Integer, toCol As Integer) As Boolean
            Dim src = ws.Column(fromCol)
            Dim dest = ws.Column(toCol)
            src.CopyTo(dest)
            dest.Width = src.Width
            Return True
        End Function

        ''' <summary>
        ''' Sorts the rows of the block on column sortCol (an absolute column number). Whole rows
        ''' move, with their styles. Ascending order: numbers, then text (case-sensitive), then
        ''' empty cells last.
        ''' </summary>
        Public Sub Sort(startRow As Integer, startCol As Integer, endRow As Integer, endCol As Integer,
                        sortCol As Integer, ascending As Boolean)
            Dim order = If(ascending, XLSortOrder.Ascending, XLSortOrder.Descending)
            ws.Range(startRow, startCol, endRow, endCol).Sort(sortCol - startCol + 1, order, True, True)
        End Sub

        ''' <summary>The last row and column with content in the selected sheet (-1 if empty).</summary>
        Public Function GetWorksheetStatistics() As SLWorksheetStatistics
            Dim lastRow = ws.LastRowUsed(XLCellsUsedOptions.Contents)
            Dim lastCol = ws.LastColumnUsed(XLCellsUsedOptions.Contents)
            Return New SLWorksheetStatistics(If(lastRow Is Nothing, -1, lastRow.RowNumber()),
                                             If(lastCol Is Nothing, -1, lastCol.ColumnNumber()))
        End Function

        ' ---- Text import ----

        ''' <summary>
        ''' Reads a text file (UTF-8 unless a byte order mark says otherwise) into the selected
        ''' sheet from startCell, one row per line, blank lines included. Fields are split on the
        ''' delimiters of options (tab alone without options). A field that reads as a number in
        ''' invariant culture is stored as a number, any other as text with surrounding quotes
        ''' removed, through the SetCellValue(String) rules. Empty fields write nothing.
        ''' </summary>
        Public Sub ImportText(path As String, startCell As String, Optional options As SLTextImportOptions = Nothing)
            If options Is Nothing Then options = New SLTextImportOptions()
            Dim delimiters As New List(Of Char)
            If options.UseTabDelimiter Then delimiters.Add(ControlChars.Tab)
            If options.UseSemicolonDelimiter Then delimiters.Add(";"c)
            If options.UseCommaDelimiter Then delimiters.Add(","c)
            If options.UseSpaceDelimiter Then delimiters.Add(" "c)
            If options.UseCustomDelimiter Then delimiters.Add(options.CustomDelimiter)

            Dim start = ws.Cell(startCell).Address
            Dim row = start.RowNumber
            For Each line In File.ReadAllLines(path, Encoding.UTF8)
                Dim col = start.ColumnNumber
                For Each part In line.Split(delimiters.ToArray())
                    Dim field = part
                    Dim number As Double
                    If Double.TryParse(field, NumberStyles.Float, CultureInfo.InvariantCulture, number) AndAlso
                       Not Double.IsNaN(number) AndAlso Not Double.IsInfinity(number) Then
                        SetCellValue(row, col, number)
                    Else
                        If field.Length >= 2 AndAlso field.StartsWith("""") AndAlso field.EndsWith("""") Then
                            field = field.Substring(1, field.Length - 2)
                        End If
                        If field <> "" Then SetCellValue(row, col, field)
                    End If
                    col += 1
                Next
                row += 1
            Next
        End Sub

    End Class

    ''' <summary>What GetWorksheetStatistics returns.</summary>
    Public Class SLWorksheetStatistics

        Public Sub New(endRow As Integer, endColumn As Integer)
            EndRowIndex = endRow
            EndColumnIndex = endColumn
        End Sub

        Public ReadOnly Property EndRowIndex As Integer
        Public ReadOnly Property EndColumnIndex As Integer

    End Class

    ''' <summary>Delimiters for ImportText. Tab is on by default.</summary>
    Public Class SLTextImportOptions
        Public Property UseTabDelimiter As Boolean = True
        Public Property UseSemicolonDelimiter As Boolean
        Public Property UseCommaDelimiter As Boolean
        Public Property UseSpaceDelimiter As Boolean
        Public Property UseCustomDelimiter As Boolean
        Public Property CustomDelimiter As Char
    End Class

End Namespace

' Stands in for Syncfusion.GroupingGridExcelConverter: writes what a GridGroupingControl shows (its
' ShownRows) to a new workbook, handing the file work to NPOI through the XlsIO stand-in.
Imports NPOI.SS.UserModel
Imports Syncfusion.Windows.Forms.Grid.Grouping

Namespace Syncfusion.GroupingGridExcelConverter

    Public Class ExcelExportingOptions
        ' Whether the groups' summary rows go into the file; the table's own summaries always do.
        Public Property ExportGroupSummary As Boolean
    End Class

    Public Class GridGroupingExcelConverterControl

        ' One sheet row per shown row from A1: the header texts, each group's caption in column A,
        ' the records with numbers and dates as such (in the column's format and alignment), and the
        ' summaries with their sums as numbers. Columns get the grid's widths; a width of 0 hides one.
        Public Sub ExportToExcel(grid As GridGroupingControl, sFile As String, options As ExcelExportingOptions)
            Dim wb As New Syncfusion.XlsIO.IWorkbook(Nothing, 1)
            Dim book = wb.Book(sFile)
            Dim sh = book.GetSheetAt(0)
            Dim columns = grid.ShownColumns()
            Dim bold = book.CreateFont()
            bold.IsBold = True
            Dim titleStyle = book.CreateCellStyle()
            titleStyle.SetFont(bold)
            Dim styles(columns.Count - 1), sumStyles(columns.Count - 1) As ICellStyle
            For i = 0 To columns.Count - 1
                Dim look = columns(i).Appearance.AnyRecordFieldCell
                styles(i) = book.CreateCellStyle()
                styles(i).Alignment = {HorizontalAlignment.Left, HorizontalAlignment.Center, HorizontalAlignment.Right}(look.HorizontalAlignment)
                If look.Format <> "" Then styles(i).DataFormat = book.CreateDataFormat().GetFormat(ExcelFormat(look.Format))
                sumStyles(i) = book.CreateCellStyle()
                sumStyles(i).CloneStyleFrom(styles(i))
                sumStyles(i).SetFont(bold)
                If columns(i).Width = 0 Then sh.SetColumnHidden(i, True) Else sh.SetColumnWidth(i, Math.Min(255 * 256, columns(i).Width * 256 \ 7))
            Next

            Dim n = 0
            For Each shown In grid.ShownRows()
                If shown.Kind = GridShownRowKind.Summary AndAlso shown.Level > 0 AndAlso Not options.ExportGroupSummary Then Continue For
                Dim row = sh.CreateRow(n)
                n += 1
                For i = 0 To columns.Count - 1
                    Dim text = shown.Texts(i)
                    Dim v = If(shown.Values Is Nothing, Nothing, shown.Values(i))
                    If (v Is Nothing OrElse IsDBNull(v)) AndAlso text = "" Then Continue For
                    Dim cell = row.CreateCell(i)
                    Select Case shown.Kind
                        Case GridShownRowKind.Record : cell.CellStyle = styles(i)
                        Case GridShownRowKind.Summary : cell.CellStyle = sumStyles(i)
                        Case Else : cell.CellStyle = titleStyle
                    End Select
                    Select Case If(v Is Nothing, TypeCode.Empty, Type.GetTypeCode(v.GetType()))
                        Case TypeCode.SByte To TypeCode.Decimal : cell.SetCellValue(CDbl(v))
                        Case TypeCode.DateTime
                            cell.SetCellValue(CDate(v))
                            If styles(i).DataFormat = 0 Then styles(i).DataFormat = book.CreateDataFormat().GetFormat("m/d/yy")
                        Case Else : cell.SetCellValue(text)
                    End Select
                Next
            Next
            wb.SaveAs(sFile)
        End Sub

        ' A .NET custom format in Excel's terms: quoted text in double quotes, and an empty negative
        ' section (which .NET fills from the first) written out: "### ### ##0.00;;' '" gives
        ' ### ### ##0.00;-### ### ##0.00;" ".
        Private Shared Function ExcelFormat(sFormat As String) As String
            Dim a = sFormat.Replace("'", """").Split(";"c)
            If a.Length > 1 AndAlso a(1) = "" Then a(1) = "-" & a(0)
            Return String.Join(";", a)
        End Function
    End Class

End Namespace

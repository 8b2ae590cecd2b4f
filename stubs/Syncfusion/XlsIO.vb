' Stands in for Syncfusion.XlsIO (Essential XlsIO): only the members VALSANOR calls to write its Excel
' files. The file work is handed to NPOI; an .xls name is the old binary format (HSSF), any other name
' .xlsx (XSSF). The vendor's IApplication, IWorkbook, ... are interfaces; here they are plain classes.
Imports System.IO
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util
Imports NP = NPOI.SS.UserModel

Namespace Syncfusion.XlsIO

    Public Enum ExcelHAlign
        ' Same number as NPOI's HorizontalAlignment.Center.
        HAlignCenter = 2
    End Enum

    Public Enum ExcelOpenType
        ' The format is read from the file itself.
        Automatic
    End Enum

    Public Class ExcelEngine
        Implements IDisposable

        Public ReadOnly Property Excel As New IApplication

        ' NPOI keeps no file open between calls, so there is nothing to free.
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class IApplication
        Public ReadOnly Property Workbooks As New IWorkbooks
    End Class

    Public Class IWorkbooks
        ' The workbook gets its format when it is first saved (see IWorkbook.Book).
        Public Function Create(iSheets As Integer) As IWorkbook
            Return New IWorkbook(Nothing, iSheets)
        End Function

        Public Function Open(sFile As String, Optional openType As ExcelOpenType = ExcelOpenType.Automatic) As IWorkbook
            Using fs As New FileStream(sFile, FileMode.Open, FileAccess.Read)
                Return New IWorkbook(WorkbookFactory.Create(fs), 0)
            End Using
        End Function
    End Class

    Public Class IWorkbook
        Private oBook As NP.IWorkbook
        Private ReadOnly iSheets As Integer
        ' Derived styles and fonts, by source index and change, so that each change makes one style
        ' and not one per cell (an .xls holds at most 4000 styles).
        Private ReadOnly dStyles As New Dictionary(Of String, ICellStyle)
        Private ReadOnly dFonts As New Dictionary(Of String, NP.IFont)

        Friend Sub New(book As NP.IWorkbook, iSheets As Integer)
            oBook = book
            Me.iSheets = iSheets
        End Sub

        ' A workbook from Create is made here, as .xls or .xlsx after the file name it is first saved
        ' under (or .xlsx when its sheets are used before that).
        Friend Function Book(Optional sFile As String = "") As NP.IWorkbook
            If oBook Is Nothing Then
                If IsXls(sFile) Then oBook = New NPOI.HSSF.UserModel.HSSFWorkbook() Else oBook = New NPOI.XSSF.UserModel.XSSFWorkbook()
                For i = 1 To iSheets
                    oBook.CreateSheet("Sheet" & i)
                Next
            End If
            Return oBook
        End Function

        Friend Shared Function IsXls(sFile As String) As Boolean
            Return String.Equals(Path.GetExtension(sFile), ".xls", StringComparison.OrdinalIgnoreCase)
        End Function

        Public ReadOnly Property Worksheets(index As Integer) As IWorksheet
            Get
                Return New IWorksheet(Me, Book().GetSheetAt(index))
            End Get
        End Property

        ' Formulas are stored without values, flagged for the spreadsheet program to work out on
        ' opening (NPOI 2.4.1's evaluator fails under Mono on negative hash codes).
        Public Sub SaveAs(sFile As String)
            Dim b = Book(sFile)
            For i = 0 To b.NumberOfSheets - 1
                b.GetSheetAt(i).ForceFormulaRecalculation = True
            Next
            Using fs As New FileStream(sFile, FileMode.Create, FileAccess.Write)
                b.Write(fs)
            End Using
        End Sub

        Public Sub Close()
            oBook = Nothing
        End Sub

        ' src with one change: "Align" (ExcelHAlign), "Format" (number format), "Size" or "Bold" (font).
        Friend Function Derived(src As ICellStyle, sWhat As String, oValue As Object) As ICellStyle
            Dim sKey = src.Index & "|" & sWhat & "|" & oValue.ToString()
            Dim s As ICellStyle = Nothing
            If Not dStyles.TryGetValue(sKey, s) Then
                s = oBook.CreateCellStyle()
                s.CloneStyleFrom(src)
                Select Case sWhat
                    Case "Align" : s.Alignment = CType(CInt(oValue), HorizontalAlignment)
                    Case "Format" : s.DataFormat = oBook.CreateDataFormat().GetFormat(CStr(oValue))
                    Case Else : s.SetFont(DerivedFont(src.GetFont(oBook), sWhat, oValue))
                End Select
                dStyles(sKey) = s
            End If
            Return s
        End Function

        Private Function DerivedFont(src As NP.IFont, sWhat As String, oValue As Object) As NP.IFont
            Dim sKey = src.Index & "|" & sWhat & "|" & oValue.ToString()
            Dim f As NP.IFont = Nothing
            If Not dFonts.TryGetValue(sKey, f) Then
                ' Copied by hand: NPOI's IFont.CloneStyleFrom shares the source's XML in an .xlsx.
                f = oBook.CreateFont()
                f.FontName = src.FontName
                f.FontHeightInPoints = src.FontHeightInPoints
                f.IsBold = src.IsBold
                f.IsItalic = src.IsItalic
                f.Color = src.Color
                If sWhat = "Size" Then f.FontHeightInPoints = CDbl(oValue) Else f.IsBold = CBool(oValue)
                dFonts(sKey) = f
            End If
            Return f
        End Function
    End Class

    Public Class IWorksheet
        Friend ReadOnly Workbook As IWorkbook
        Friend ReadOnly Sheet As ISheet

        Friend Sub New(wb As IWorkbook, sh As ISheet)
            Workbook = wb
            Sheet = sh
        End Sub

        ' "A1" or "A1:O1".
        Public ReadOnly Property Range(sAddress As String) As IRange
            Get
                Return New IRange(Me, CellRangeAddress.ValueOf(sAddress), False)
            End Get
        End Property

        ' Moves row iRow (1-based) and everything below it down one row.
        Public Sub InsertRow(iRow As Integer)
            If Sheet.PhysicalNumberOfRows > 0 AndAlso iRow - 1 <= Sheet.LastRowNum Then Sheet.ShiftRows(iRow - 1, Sheet.LastRowNum, 1)
        End Sub

        ' Rows of the table from (iFirstRow, iFirstCol), 1-based: numbers as numbers, dates as dates,
        ' the rest as text, empty values left blank. The callers pass bHeader False: no header row.
        Public Sub ImportDataTable(dt As DataTable, bHeader As Boolean, iFirstRow As Integer, iFirstCol As Integer)
            For r = 0 To dt.Rows.Count - 1
                Dim row = If(Sheet.GetRow(iFirstRow - 1 + r), Sheet.CreateRow(iFirstRow - 1 + r))
                For c = 0 To dt.Columns.Count - 1
                    Dim v = dt.Rows(r)(c)
                    Dim code = Type.GetTypeCode(v.GetType())
                    If code = TypeCode.DBNull Then Continue For
                    Dim cell = If(row.GetCell(iFirstCol - 1 + c), row.CreateCell(iFirstCol - 1 + c))
                    Select Case code
                        Case TypeCode.SByte To TypeCode.Decimal : cell.SetCellValue(CDbl(v))
                        Case TypeCode.Boolean : cell.SetCellValue(CBool(v))
                        Case TypeCode.DateTime
                            cell.SetCellValue(CDate(v))
                            ' Built-in format 14, the reader's short date, unless a format was set.
                            If cell.CellStyle.DataFormat = 0 Then cell.CellStyle = Workbook.Derived(cell.CellStyle, "Format", "m/d/yy")
                        Case Else : cell.SetCellValue(v.ToString())
                    End Select
                Next
            Next
        End Sub
    End Class

    Public Class IRange
        Private ReadOnly oWs As IWorksheet
        Private ReadOnly oAddr As CellRangeAddress
        Private ReadOnly bRows As Boolean

        Friend Sub New(ws As IWorksheet, addr As CellRangeAddress, bEntireRows As Boolean)
            oWs = ws
            oAddr = addr
            bRows = bEntireRows
        End Sub

        ' The cells of the range, made when missing; for whole rows only the cells that exist.
        Private Iterator Function Cells() As IEnumerable(Of ICell)
            For r = oAddr.FirstRow To oAddr.LastRow
                Dim row = If(oWs.Sheet.GetRow(r), oWs.Sheet.CreateRow(r))
                If bRows Then
                    For Each c In row.Cells.ToList()
                        Yield c
                    Next
                Else
                    For c = oAddr.FirstColumn To oAddr.LastColumn
                        Yield If(row.GetCell(c), row.CreateCell(c))
                    Next
                End If
            Next
        End Function

        Friend Sub Restyle(sWhat As String, oValue As Object)
            For Each c In Cells()
                c.CellStyle = oWs.Workbook.Derived(c.CellStyle, sWhat, oValue)
            Next
            If bRows Then
                For r = oAddr.FirstRow To oAddr.LastRow
                    Dim row = oWs.Sheet.GetRow(r)
                    row.RowStyle = oWs.Workbook.Derived(If(row.RowStyle, oWs.Workbook.Book().GetCellStyleAt(0)), sWhat, oValue)
                Next
            End If
        End Sub

        Public WriteOnly Property Value As String
            Set(value As String)
                For Each c In Cells()
                    c.SetCellValue(value)
                Next
            End Set
        End Property

        Public WriteOnly Property Formula As String
            Set(value As String)
                If value.StartsWith("=") Then value = value.Substring(1)
                For Each c In Cells()
                    c.SetCellFormula(value)
                Next
            End Set
        End Property

        Public Sub Merge()
            oWs.Sheet.AddMergedRegion(New CellRangeAddress(oAddr.FirstRow, oAddr.LastRow, oAddr.FirstColumn, oAddr.LastColumn))
        End Sub

        Public WriteOnly Property HorizontalAlignment As ExcelHAlign
            Set(value As ExcelHAlign)
                Restyle("Align", value)
            End Set
        End Property

        Public WriteOnly Property NumberFormat As String
            Set(value As String)
                Restyle("Format", value)
            End Set
        End Property

        ' In characters; 0 hides the column.
        Public WriteOnly Property ColumnWidth As Double
            Set(value As Double)
                For c = oAddr.FirstColumn To oAddr.LastColumn
                    If value = 0 Then oWs.Sheet.SetColumnHidden(c, True) Else oWs.Sheet.SetColumnWidth(c, CInt(value * 256))
                Next
            End Set
        End Property

        Public ReadOnly Property EntireRow As IRange
            Get
                Return New IRange(oWs, oAddr, True)
            End Get
        End Property

        Public ReadOnly Property CellStyle As IStyle
            Get
                Return New IStyle(Me)
            End Get
        End Property
    End Class

    Public Class IStyle
        Public ReadOnly Property Font As IFont

        Friend Sub New(range As IRange)
            Font = New IFont(range)
        End Sub
    End Class

    ' Each setting goes straight to the range's cells (for EntireRow: the row's cells that exist and the row).
    Public Class IFont
        Private ReadOnly oRange As IRange

        Friend Sub New(range As IRange)
            oRange = range
        End Sub

        Public WriteOnly Property Size As Double
            Set(value As Double)
                oRange.Restyle("Size", value)
            End Set
        End Property

        Public WriteOnly Property Bold As Boolean
            Set(value As Boolean)
                oRange.Restyle("Bold", value)
            End Set
        End Property
    End Class

End Namespace

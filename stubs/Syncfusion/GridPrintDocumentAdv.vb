' Stand-in for Syncfusion's GridPrintDocumentAdv (Syncfusion.GridHelperClasses, a paid product that no
' registry here serves): a PrintDocument that prints the rows the stand-in GridGroupingControl shows
' (column header, group captions, records, summaries), page after page, leaving a band at the top and
' at the bottom of each page to the DrawGridPrintHeader and DrawGridPrintFooter handlers.
Imports System.Drawing.Printing
Imports Syncfusion.Windows.Forms.Grid
Imports Syncfusion.Windows.Forms.Grid.Grouping

Namespace Syncfusion.GridHelperClasses

    Public Class GridPrintHeaderFooterTemplateArgs
        Inherits EventArgs

        Friend Sub New(ByVal drawRectangle As Rectangle, ByVal graphics As Graphics, ByVal pageNumber As Integer, ByVal pageCount As Integer)
            Me.DrawRectangle = drawRectangle
            Me.Graphics = graphics
            Me.PageNumber = pageNumber
            Me.PageCount = pageCount
        End Sub

        Public ReadOnly Property DrawRectangle As Rectangle
        Public ReadOnly Property Graphics As Graphics
        Public ReadOnly Property PageNumber As Integer
        Public ReadOnly Property PageCount As Integer
    End Class

    Public Class GridPrintDocumentAdv
        Inherits PrintDocument

        Public Delegate Sub DrawGridHeaderFooterEventHandler(ByVal sender As Object, ByVal e As GridPrintHeaderFooterTemplateArgs)
        Public Event DrawGridPrintHeader As DrawGridHeaderFooterEventHandler
        Public Event DrawGridPrintFooter As DrawGridHeaderFooterEventHandler

        ''' <summary>Room left for the header between the top margin and the grid, and for the footer
        ''' between the grid and the bottom margin, in hundredths of an inch.</summary>
        Public Property HeaderHeight As Integer
        Public Property FooterHeight As Integer
        ''' <summary>A grid wider than the page is always scaled down to the page's width (never cut, nor
        ''' spread over more pages), so these two are kept as set.</summary>
        Public Property ScaleColumnsToFitPage As Boolean
        Public Property PagesToFit As Integer = 1

        Private ReadOnly myGrid As GridGroupingControl
        Private myColumns As List(Of GridColumnDescriptor)
        Private myHeader As GridShownRow
        Private myRows As List(Of GridShownRow)
        Private myPageStarts As List(Of Integer)
        Private myScale As Single
        Private myPage As Integer
        Private myFonts As Dictionary(Of GridShownRowKind, Font)
        Private Shared ReadOnly OnMono As Boolean = Type.GetType("Mono.Runtime") IsNot Nothing

        Public Sub New(ByVal tableControl As GridTableControl)
            myGrid = tableControl.Grid
        End Sub

        Private ReadOnly Property IsPreview As Boolean
            Get
                Return PrintController IsNot Nothing AndAlso PrintController.IsPreview
            End Get
        End Property

        Protected Overrides Sub OnBeginPrint(ByVal e As PrintEventArgs)
            MyBase.OnBeginPrint(e)
            myColumns = myGrid.ShownColumns()
            Dim rows = myGrid.ShownRows()
            myHeader = rows.FirstOrDefault(Function(r) r.Kind = GridShownRowKind.ColumnHeader)
            myRows = rows.Where(Function(r) r.Kind <> GridShownRowKind.ColumnHeader).ToList()
            Dim a = myGrid.Table.Appearance
            Dim bold As New Font(myGrid.Font, FontStyle.Bold)
            myFonts = New Dictionary(Of GridShownRowKind, Font) From {
                {GridShownRowKind.ColumnHeader, myGrid.Font},
                {GridShownRowKind.Caption, If(a.GroupCaptionCell.Font Is Nothing, bold, a.GroupCaptionCell.Font.ToFont(bold))},
                {GridShownRowKind.Record, If(a.AnyRecordFieldCell.Font Is Nothing, myGrid.Font, a.AnyRecordFieldCell.Font.ToFont(myGrid.Font))},
                {GridShownRowKind.Summary, New Font(If(a.AnySummaryCell.Font Is Nothing, myGrid.Font, a.AnySummaryCell.Font.ToFont(myGrid.Font)), FontStyle.Bold)}}
            myPageStarts = Nothing
            myPage = 0
        End Sub

        ''' <summary>Mono's preview draws every page on a bitmap of the paper's portrait size, whatever
        ''' Landscape says; there a landscape page becomes a paper as wide as the paper is long.</summary>
        Protected Overrides Sub OnQueryPageSettings(ByVal e As QueryPageSettingsEventArgs)
            MyBase.OnQueryPageSettings(e)
            Dim ps = e.PageSettings
            If ps.Landscape AndAlso OnMono AndAlso IsPreview Then
                ps.PaperSize = New PaperSize(ps.PaperSize.PaperName, ps.PaperSize.Height, ps.PaperSize.Width)
                ps.Landscape = False
            End If
        End Sub

        Protected Overrides Sub OnPrintPage(ByVal e As PrintPageEventArgs)
            MyBase.OnPrintPage(e)
            ' Worked out here rather than taken from e.MarginBounds, which Mono gets wrong on landscape pages.
            Dim ps = e.PageSettings, m = ps.Margins
            Dim w = If(ps.Landscape, ps.PaperSize.Height, ps.PaperSize.Width)
            Dim h = If(ps.Landscape, ps.PaperSize.Width, ps.PaperSize.Height)
            Dim area As New Rectangle(m.Left, m.Top, w - m.Left - m.Right, h - m.Top - m.Bottom)
            Dim body As New Rectangle(area.X, area.Y + HeaderHeight, area.Width, area.Height - HeaderHeight - FooterHeight)
            If myPageStarts Is Nothing Then Paginate(body)
            myPage += 1
            If OnMono AndAlso Not IsPreview Then
                ' Mono's printer Graphics lays text out in other units than it draws it (centred text drifts,
                ' text in a cell's rectangle is dropped), so the page is drawn on a bitmap of 200 dots an
                ' inch, which is printed. At 100 "dpi" fonts come out at their size in hundredths of an inch.
                Using page As New Bitmap(w * 2, h * 2)
                    page.SetResolution(100, 100)
                    Using g = Graphics.FromImage(page)
                        g.Clear(Color.White)
                        g.ScaleTransform(2, 2)
                        DrawPage(g, area, body, h)
                    End Using
                    e.Graphics.DrawImage(page, 0, 0, w, h)
                End Using
            Else
                DrawPage(e.Graphics, area, body, h)
            End If
            e.HasMorePages = myPage < myPageStarts.Count - 1
        End Sub

        Private Sub DrawPage(ByVal g As Graphics, ByVal area As Rectangle, ByVal body As Rectangle, ByVal paperHeight As Integer)
            Dim count = myPageStarts.Count - 1
            ' The header's rectangle runs from the paper's top edge to the grid, the footer's from the grid to
            ' the bottom edge: the forms draw 10 below the top of theirs and 20 above the bottom, and ANO's
            ' three title lines need its top margin too.
            RaiseEvent DrawGridPrintHeader(Me, New GridPrintHeaderFooterTemplateArgs(New Rectangle(area.X, 0, area.Width, body.Top), g, myPage, count))
            RaiseEvent DrawGridPrintFooter(Me, New GridPrintHeaderFooterTemplateArgs(New Rectangle(area.X, body.Bottom, area.Width, paperHeight - body.Bottom), g, myPage, count))

            Dim state = g.Save()
            g.TranslateTransform(body.X, body.Y)
            g.ScaleTransform(myScale, myScale)
            Dim blackWhite = myGrid.TableModel.Properties.BlackWhite
            Using linePen As New Pen(If(blackWhite, Color.Black, Color.Gray), 0)
                Dim y = 0
                If myHeader IsNot Nothing Then y += DrawRow(g, linePen, myHeader, y, blackWhite)
                For i = myPageStarts(myPage - 1) To myPageStarts(myPage) - 1
                    y += DrawRow(g, linePen, myRows(i), y, blackWhite)
                Next
                If myGrid.TableModel.Properties.PrintFrame Then g.DrawRectangle(Pens.Black, 0, 0, myColumns.Sum(Function(c) c.Width), y)
            End Using
            g.Restore(state)
        End Sub

        ''' <summary>Scale and the first row of each page (plus the end), known before the first page so that
        ''' each page's header and footer get the real page count.</summary>
        Private Sub Paginate(ByVal body As Rectangle)
            Dim width = myColumns.Sum(Function(c) c.Width)
            myScale = If(width > body.Width, CSng(body.Width / width), 1.0F)
            Dim room = body.Height / myScale - If(myHeader Is Nothing, 0, RowHeight(myHeader))
            myPageStarts = New List(Of Integer) From {0}
            Dim y = 0
            For i = 0 To myRows.Count - 1
                Dim h = RowHeight(myRows(i))
                If y > 0 AndAlso y + h > room Then
                    myPageStarts.Add(i)
                    y = 0
                End If
                y += h
            Next
            myPageStarts.Add(myRows.Count)
        End Sub

        Private Function RowHeight(ByVal r As GridShownRow) As Integer
            Select Case r.Kind
                Case GridShownRowKind.ColumnHeader : Return myGrid.Table.DefaultColumnHeaderRowHeight
                Case GridShownRowKind.Caption : Return myGrid.Table.DefaultCaptionRowHeight
                Case GridShownRowKind.Summary : Return myGrid.Table.DefaultSummaryRowHeight
                Case Else : Return myGrid.Table.DefaultRecordRowHeight
            End Select
        End Function

        ''' <summary>Draws one row at y, in the grid's own units (pixels as hundredths of an inch), and
        ''' answers its height.</summary>
        Private Function DrawRow(ByVal g As Graphics, ByVal linePen As Pen, ByVal r As GridShownRow, ByVal y As Integer, ByVal blackWhite As Boolean) As Integer
            Dim h = RowHeight(r)
            Dim width = myColumns.Sum(Function(c) c.Width)
            Dim font = myFonts(r.Kind)
            Dim back = Color.Empty
            If r.Kind = GridShownRowKind.ColumnHeader OrElse r.Kind = GridShownRowKind.Caption Then back = Color.Gainsboro
            If r.Kind = GridShownRowKind.Summary AndAlso r.Summary IsNot Nothing AndAlso r.Summary.Appearance.AnySummaryCell.Interior IsNot Nothing Then back = r.Summary.Appearance.AnySummaryCell.Interior.BackColor
            If Not back.IsEmpty AndAlso Not blackWhite Then
                Using b As New SolidBrush(back)
                    g.FillRectangle(b, 0, y, width, h)
                End Using
            End If
            Using sf As New StringFormat(StringFormatFlags.NoWrap)
                sf.LineAlignment = StringAlignment.Center
                sf.Trimming = StringTrimming.EllipsisCharacter
                If r.Kind = GridShownRowKind.Caption Then
                    ' The caption's text runs across the row, indented by its group's depth.
                    Dim indent = 3 + (r.Level - 1) * 12
                    g.DrawString(r.Texts(0), font, Brushes.Black, New RectangleF(indent, y, width - indent, h), sf)
                    g.DrawRectangle(linePen, 0, y, width, h)
                    Return h
                End If
                Dim x = 0
                For i = 0 To myColumns.Count - 1
                    Dim c = myColumns(i)
                    Dim align = c.Appearance.AnyRecordFieldCell.HorizontalAlignment
                    If r.Kind = GridShownRowKind.ColumnHeader Then align = GridHorizontalAlignment.Center
                    If r.Kind = GridShownRowKind.Summary AndAlso r.Summary IsNot Nothing Then
                        Dim sc = r.Summary.SummaryColumns.FirstOrDefault(Function(s) String.Equals(s.DataMember, c.Name, StringComparison.OrdinalIgnoreCase))
                        If sc IsNot Nothing Then align = sc.Appearance.AnySummaryCell.HorizontalAlignment
                    End If
                    sf.Alignment = If(align = GridHorizontalAlignment.Right, StringAlignment.Far, If(align = GridHorizontalAlignment.Center, StringAlignment.Center, StringAlignment.Near))
                    g.DrawString(r.Texts(i), font, Brushes.Black, New RectangleF(x + 2, y, c.Width - 4, h), sf)
                    g.DrawRectangle(linePen, x, y, c.Width, h)
                    x += c.Width
                Next
            End Using
            Return h
        End Function

    End Class

End Namespace

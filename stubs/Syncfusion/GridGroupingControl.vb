' Stand-in for Syncfusion's GridGroupingControl (a paid product that no registry here serves), built
' on Windows Forms' DataGridView: it shows a DataTable's records, grouped under caption rows by the
' grouped columns, with summary rows under each group and under the whole table, a filter bar and
' sorting by a click on a column's header. ShownRows is what it shows, and what the printout and the
' Excel export read.
Imports System.ComponentModel
Imports Syncfusion.Grouping

Namespace Syncfusion.Windows.Forms.Grid.Grouping

    Public Class GridGroupingControl
        Inherits UserControl
        Implements ISupportInitialize

        Private ReadOnly myView As New DataGridView
        Private ReadOnly myFilterBar As New Panel
        Private ReadOnly myFilters As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Private myDataSource As Object
        Private mySortColumn As String
        Private mySortDescending As Boolean
        Private myDirty As Boolean
        Friend FilterWired As Boolean

        Public Event TableControlCellDoubleClick As GridTableControlCellClickEventHandler
        Public Event TableControlCurrentCellControlDoubleClick As GridTableControlControlEventHandler

        Public Sub New()
            TableControl = New GridTableControl(Me)
            With myView
                .Dock = DockStyle.Fill
                .ReadOnly = True
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .AllowUserToResizeRows = False
                .RowHeadersWidth = 24
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                .MultiSelect = False
                .BackgroundColor = SystemColors.Window
            End With
            myFilterBar.Dock = DockStyle.Top
            myFilterBar.Height = 22
            myFilterBar.Visible = False
            Controls.Add(myView)
            Controls.Add(myFilterBar)
            AddHandler myView.CellDoubleClick, AddressOf View_CellDoubleClick
            AddHandler myView.ColumnHeaderMouseDoubleClick, AddressOf View_ColumnHeaderMouseDoubleClick
            AddHandler myView.ColumnHeaderMouseClick, AddressOf View_ColumnHeaderMouseClick
            AddHandler myView.CurrentCellChanged, AddressOf View_CurrentCellChanged
            AddHandler myView.RowPrePaint, AddressOf View_RowPrePaint
            AddHandler myView.ColumnWidthChanged, Sub(s, e) PlaceFilterBoxes()
        End Sub

#Region "Settings"
        Public ReadOnly Property TableControl As GridTableControl
        Public ReadOnly Property Table As New GridTable
        Public ReadOnly Property TableModel As New GridTableModel
        Public ReadOnly Property TableOptions As New GridTableOptions
        Public ReadOnly Property TopLevelGroupOptions As New GridGroupOptions
        Public ReadOnly Property GridGroupDropArea As New GridGroupDropArea
        Public ReadOnly Property TableDescriptor As New GridTableDescriptor
        ''' <summary>
        ''' From here down to BrowseOnly the settings are only kept, and nothing in this control
        ''' reads them, while Syncfusion's control applies them to its look and behaviour.
        ''' </summary>
        Public Property GridVisualStyles As Syncfusion.Windows.Forms.GridVisualStyles
        Public Property EnableAutoSize As Boolean
        Public Property AllowedOptimizations As EngineOptimizations
        Public Property AlphaBlendSelectionColor As Color
        Public Property ShowCurrentCellBorderBehavior As Syncfusion.Windows.Forms.Grid.GridShowCurrentCellBorder
        Public Property UseRightToLeftCompatibleTextBox As Boolean
        Public Property VersionInfo As String
        Public Property BrowseOnly As Boolean

        ''' <summary>A DataTable: one record per row. The column descriptors are made anew from its columns.</summary>
        Public Property DataSource As Object
            Get
                Return myDataSource
            End Get
            Set(ByVal value As Object)
                myDataSource = value
                myFilters.Clear()
                myFilterBar.Controls.Clear()
                mySortColumn = Nothing
                Table.CurrentRecord = Nothing
                TableDescriptor.Columns.Clear()
                TableDescriptor.VisibleColumns.Clear()
                ' Only a DataTable gives records here, and any other source shows an empty grid,
                ' while Syncfusion's control also binds lists and views.
                Dim dt = TryCast(value, DataTable)
                If dt IsNot Nothing Then
                    For Each c As DataColumn In dt.Columns
                        TableDescriptor.Columns.Add(New GridColumnDescriptor(c.ColumnName))
                        TableDescriptor.VisibleColumns.Add(c.ColumnName)
                    Next
                End If
                ' The program sets the columns, groups and summaries right after; the rows are shown
                ' once it is done.
                myDirty = True
                If IsHandleCreated Then BeginInvoke(New MethodInvoker(AddressOf RefreshView))
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
#End Region

#Region "What the grid shows"
        Friend Function ShownColumns() As List(Of GridColumnDescriptor)
            Return TableDescriptor.VisibleColumns.Select(Function(n) TableDescriptor.Columns.Find(n)).Where(Function(c) c IsNot Nothing).ToList()
        End Function

        Friend Function ShownRows() As List(Of GridShownRow)
            Dim columns = ShownColumns()
            Dim rows As New List(Of GridShownRow)
            rows.Add(New GridShownRow With {.Kind = GridShownRowKind.ColumnHeader, .Texts = columns.Select(Function(c) c.HeaderText).ToArray()})
            Dim dt = TryCast(myDataSource, DataTable)
            If dt Is Nothing Then Return rows
            Dim records = dt.Rows.Cast(Of DataRow)().Where(Function(r) r.RowState <> DataRowState.Deleted).Select(Function(r) New Record(r, TableDescriptor)).Where(AddressOf PassesFilters).ToList()
            If mySortColumn IsNot Nothing Then
                Dim sorted = records.OrderBy(Function(r) r.GetValue(mySortColumn), New ValueComparer)
                records = If(mySortDescending, sorted.Reverse(), sorted).ToList()
            End If
            AddGroup(rows, columns, records, 0)
            Return rows
        End Function

        Private Sub AddGroup(ByVal rows As List(Of GridShownRow), ByVal columns As List(Of GridColumnDescriptor), ByVal records As List(Of Record), ByVal level As Integer)
            If level < TableDescriptor.GroupedColumns.Count Then
                Dim name = TableDescriptor.GroupedColumns(level)
                Dim column = TableDescriptor.Columns.Find(name)
                For Each group In records.GroupBy(Function(r) FormatValue(r.GetValue(name), column)).OrderBy(Function(g) g.First().GetValue(name), New ValueComparer)
                    Dim caption = If(column Is Nothing, name, column.HeaderText) & ": " & group.Key & " - " & group.Count() & " Items"
                    Dim texts = columns.Select(Function(c) "").ToArray()
                    If texts.Length > 0 Then texts(0) = caption
                    ' Captions here can't be folded and every group stays open, while Syncfusion's
                    ' caption rows carry a button that collapses the group.
                    rows.Add(New GridShownRow With {.Kind = GridShownRowKind.Caption, .Level = level + 1, .Texts = texts, .Values = New Object(columns.Count - 1) {}})
                    AddGroup(rows, columns, group.ToList(), level + 1)
                Next
            Else
                For Each r In records
                    Dim values = columns.Select(Function(c) r.GetValue(c.Name)).ToArray()
                    rows.Add(New GridShownRow With {.Kind = GridShownRowKind.Record, .Level = level, .Record = r, .Values = values,
                             .Texts = columns.Select(Function(c, i) FormatValue(values(i), c)).ToArray()})
                Next
            End If
            ' Summaries close each group, and the table (level 0).
            For Each summary In TableDescriptor.SummaryRows
                Dim row As New GridShownRow With {.Kind = GridShownRowKind.Summary, .Level = level, .Summary = summary,
                    .Texts = columns.Select(Function(c) "").ToArray(), .Values = New Object(columns.Count - 1) {}}
                For Each sc In summary.SummaryColumns
                    Dim i = columns.FindIndex(Function(c) String.Equals(c.Name, sc.DataMember, StringComparison.OrdinalIgnoreCase))
                    If i < 0 Then Continue For
                    Dim total As Double = 0
                    For Each r In records
                        Dim v = r.GetValue(sc.DataMember)
                        If Not IsDBNull(v) AndAlso v IsNot Nothing Then total += Convert.ToDouble(v)
                    Next
                    row.Values(i) = total
                    row.Texts(i) = FormatSummary(total, sc.Format)
                Next
                If row.Texts.Length > 0 AndAlso row.Texts(0) = "" Then row.Texts(0) = summary.Title
                rows.Add(row)
            Next
        End Sub

        Private Function PassesFilters(ByVal r As Record) As Boolean
            For Each f In myFilters
                If f.Value = "" Then Continue For
                Dim text = FormatValue(r.GetValue(f.Key), TableDescriptor.Columns.Find(f.Key))
                ' The filter here is the text typed in the box, matched as a prefix of the shown
                ' text without case, while Syncfusion's filter bar offers a drop-down of the
                ' column's values.
                If Not text.StartsWith(f.Value, StringComparison.CurrentCultureIgnoreCase) Then Return False
            Next
            Return True
        End Function

        Private Shared Function FormatValue(ByVal value As Object, ByVal column As GridColumnDescriptor) As String
            If value Is Nothing OrElse IsDBNull(value) Then Return ""
            Dim format = If(column Is Nothing, "", column.Appearance.AnyRecordFieldCell.Format)
            If format <> "" AndAlso TypeOf value Is IFormattable Then Return DirectCast(value, IFormattable).ToString(format, Nothing).Trim()
            Return value.ToString()
        End Function

        ''' <summary>"{Sum:format}" gives the sum in that format; "{Sum}" as it is.</summary>
        Private Shared Function FormatSummary(ByVal total As Double, ByVal format As String) As String
            ' Only {Sum} placeholders are filled here, and others, such as {Count}, stay as
            ' written, while Syncfusion fills each one from the summary.
            Return System.Text.RegularExpressions.Regex.Replace(format, "\{Sum(?::([^}]*))?\}", Function(m) total.ToString(m.Groups(1).Value).Trim())
        End Function

        ''' <summary>Orders values of a column: empty first, then numbers, dates and texts as such.</summary>
        Private Class ValueComparer
            Implements IComparer(Of Object)

            Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer(Of Object).Compare
                Dim xEmpty = x Is Nothing OrElse IsDBNull(x), yEmpty = y Is Nothing OrElse IsDBNull(y)
                If xEmpty OrElse yEmpty Then Return If(xEmpty, If(yEmpty, 0, -1), 1)
                If TypeOf x Is String OrElse TypeOf y Is String Then Return String.Compare(x.ToString(), y.ToString(), StringComparison.CurrentCultureIgnoreCase)
                Return Collections.Comparer.Default.Compare(x, y)
            End Function
        End Class
#End Region

#Region "The view"
        Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)
            MyBase.OnHandleCreated(e)
            If myDirty Then BeginInvoke(New MethodInvoker(AddressOf RefreshView))
        End Sub

        ''' <summary>Fills the DataGridView with ShownRows.</summary>
        Private Sub RefreshView()
            myDirty = False
            Dim columns = ShownColumns()
            Dim rows = ShownRows()
            myView.SuspendLayout()
            myView.Rows.Clear()
            myView.Columns.Clear()
            myView.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            myView.ColumnHeadersHeight = Math.Max(Table.DefaultColumnHeaderRowHeight, 18)
            myView.RowTemplate.Height = Table.DefaultRecordRowHeight
            If Table.Appearance.AnyRecordFieldCell.Font IsNot Nothing Then myView.DefaultCellStyle.Font = Table.Appearance.AnyRecordFieldCell.Font.ToFont(Font)
            For Each c In columns
                Dim col As New DataGridViewTextBoxColumn With {.HeaderText = c.HeaderText, .Width = Math.Max(c.Width, 5), .SortMode = DataGridViewColumnSortMode.NotSortable}
                col.DefaultCellStyle.Alignment = ToAlignment(c.Appearance.AnyRecordFieldCell.HorizontalAlignment)
                If c.Name.Equals(mySortColumn, StringComparison.OrdinalIgnoreCase) Then col.HeaderText &= If(mySortDescending, " ▼", " ▲")
                myView.Columns.Add(col)
            Next
            For Each r In rows.Skip(1)
                Dim i = myView.Rows.Add(r.Texts)
                Dim viewRow = myView.Rows(i)
                viewRow.Tag = r
                If r.Kind = GridShownRowKind.Caption Then
                    viewRow.Height = Table.DefaultCaptionRowHeight
                    viewRow.DefaultCellStyle.Font = If(Table.Appearance.GroupCaptionCell.Font, New GridFontInfo(New Font(Font, FontStyle.Bold))).ToFont(Font)
                ElseIf r.Kind = GridShownRowKind.Summary Then
                    viewRow.Height = Table.DefaultSummaryRowHeight
                    viewRow.DefaultCellStyle.Font = If(Table.Appearance.AnySummaryCell.Font, New GridFontInfo(New Font(Font, FontStyle.Bold))).ToFont(Font)
                    Dim interior = r.Summary.Appearance.AnySummaryCell.Interior
                    If interior IsNot Nothing Then viewRow.DefaultCellStyle.BackColor = interior.BackColor
                    For Each sc In r.Summary.SummaryColumns
                        Dim ci = columns.FindIndex(Function(c) String.Equals(c.Name, sc.DataMember, StringComparison.OrdinalIgnoreCase))
                        If ci >= 0 Then viewRow.Cells(ci).Style.Alignment = ToAlignment(sc.Appearance.AnySummaryCell.HorizontalAlignment)
                    Next
                End If
            Next
            myView.ResumeLayout()
            If Table.CurrentRecord Is Nothing Then View_CurrentCellChanged(Nothing, EventArgs.Empty)
            BuildFilterBar(columns)
        End Sub

        Private Shared Function ToAlignment(ByVal alignment As Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment) As DataGridViewContentAlignment
            Select Case alignment
                Case Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Center : Return DataGridViewContentAlignment.MiddleCenter
                Case Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Right : Return DataGridViewContentAlignment.MiddleRight
                Case Else : Return DataGridViewContentAlignment.MiddleLeft
            End Select
        End Function

        ''' <summary>A caption's text runs across its whole row.</summary>
        Private Sub View_RowPrePaint(ByVal sender As Object, ByVal e As DataGridViewRowPrePaintEventArgs)
            Dim r = TryCast(myView.Rows(e.RowIndex).Tag, GridShownRow)
            If r Is Nothing OrElse r.Kind <> GridShownRowKind.Caption Then Return
            Dim bounds = e.RowBounds
            Using back As New SolidBrush(SystemColors.Control), fore As New SolidBrush(SystemColors.ControlText)
                e.Graphics.FillRectangle(back, bounds)
                e.Graphics.DrawLine(SystemPens.ControlDark, bounds.Left, bounds.Bottom - 1, bounds.Right, bounds.Bottom - 1)
                Dim textBounds As New RectangleF(bounds.Left + myView.RowHeadersWidth + 4 - myView.HorizontalScrollingOffset, bounds.Top, bounds.Width, bounds.Height)
                Using sf As New StringFormat With {.LineAlignment = StringAlignment.Center}
                    e.Graphics.DrawString(r.Texts(0), myView.Rows(e.RowIndex).DefaultCellStyle.Font, fore, textBounds, sf)
                End Using
            End Using
            e.Handled = True
        End Sub

        Private Sub View_CurrentCellChanged(ByVal sender As Object, ByVal e As EventArgs)
            Dim row = myView.CurrentRow
            Dim r = If(row Is Nothing, Nothing, TryCast(row.Tag, GridShownRow))
            If r IsNot Nothing AndAlso r.Kind = GridShownRowKind.Record Then Table.CurrentRecord = r.Record
        End Sub

        ''' <summary>Numbered as Syncfusion numbers them: row 1 the column header (then the filter bar),
        ''' column 1 the first shown column after the group indents.</summary>
        Private Sub View_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
            If e.RowIndex < 0 Then Return
            Dim firstRow = If(myFilterBar.Visible, 3, 2)
            RaiseDoubleClick(e.RowIndex + firstRow, e.ColumnIndex + 1 + TableDescriptor.GroupedColumns.Count)
        End Sub

        Private Sub View_ColumnHeaderMouseDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs)
            RaiseDoubleClick(1, e.ColumnIndex + 1 + TableDescriptor.GroupedColumns.Count)
        End Sub

        Private Sub RaiseDoubleClick(ByVal rowIndex As Integer, ByVal colIndex As Integer)
            RaiseEvent TableControlCurrentCellControlDoubleClick(Me, New GridTableControlControlEventArgs(TableControl))
            RaiseEvent TableControlCellDoubleClick(Me, New GridTableControlCellClickEventArgs(TableControl, New Syncfusion.Windows.Forms.Grid.GridCellClickEventArgs(rowIndex, colIndex)))
        End Sub

        Private Sub View_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs)
            If Not TableOptions.AllowSortColumns OrElse e.Button <> MouseButtons.Left Then Return
            Dim name = ShownColumns()(e.ColumnIndex).Name
            mySortDescending = name.Equals(mySortColumn, StringComparison.OrdinalIgnoreCase) AndAlso Not mySortDescending
            mySortColumn = name
            RefreshView()
        End Sub

        Private Sub BuildFilterBar(ByVal columns As List(Of GridColumnDescriptor))
            myFilterBar.Visible = FilterWired AndAlso TopLevelGroupOptions.ShowFilterBar
            If Not myFilterBar.Visible OrElse myFilterBar.Controls.Count = columns.Count Then
                PlaceFilterBoxes()
                Return
            End If
            myFilterBar.Controls.Clear()
            For Each c In columns
                Dim box As New TextBox With {.Tag = c.Name, .Enabled = c.AllowFilter}
                If myFilters.ContainsKey(c.Name) Then box.Text = myFilters(c.Name)
                AddHandler box.TextChanged, Sub(s, e)
                                                myFilters(CStr(box.Tag)) = box.Text
                                                RefreshView()
                                            End Sub
                myFilterBar.Controls.Add(box)
            Next
            PlaceFilterBoxes()
        End Sub

        Private Sub PlaceFilterBoxes()
            Dim x = myView.RowHeadersWidth - myView.HorizontalScrollingOffset
            For i = 0 To Math.Min(myFilterBar.Controls.Count, myView.Columns.Count) - 1
                myFilterBar.Controls(i).SetBounds(x, 0, myView.Columns(i).Width, myFilterBar.Height)
                x += myView.Columns(i).Width
            Next
        End Sub
#End Region

    End Class

End Namespace

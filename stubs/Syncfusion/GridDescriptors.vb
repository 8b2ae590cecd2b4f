' Stand-in for the descriptors and options of Syncfusion's grouping grid (a paid product that no
' registry here serves): what the program sets on GridGroupingControl, which reads them when it shows
' its rows.
Imports Syncfusion.Windows.Forms.Grid

Namespace Syncfusion.Windows.Forms.Grid.Grouping

    Public Class GridTableCellAppearance
        Public ReadOnly Property AnyRecordFieldCell As New GridStyleInfo
        Public ReadOnly Property AnySummaryCell As New GridStyleInfo
        Public ReadOnly Property GroupCaptionCell As New GridStyleInfo
        Public ReadOnly Property GroupCaptionRowHeaderCell As New GridStyleInfo
    End Class

    Public Class GridColumnDescriptor
        Private myHeaderText As String

        Friend Sub New(ByVal name As String)
            Me.Name = name
        End Sub

        Public ReadOnly Property Name As String
        Public Property Width As Integer = 80
        Public Property [ReadOnly] As Boolean
        Public Property AllowFilter As Boolean
        Public ReadOnly Property Appearance As New GridTableCellAppearance

        Public Property HeaderText As String
            Get
                Return If(myHeaderText, Name)
            End Get
            Set(ByVal value As String)
                myHeaderText = value
            End Set
        End Property
    End Class

    ''' <summary>Columns found by name without case, or by index.</summary>
    Public Class GridColumnDescriptorCollection
        Inherits System.Collections.ObjectModel.Collection(Of GridColumnDescriptor)

        Default Public Overloads ReadOnly Property Item(ByVal name As String) As GridColumnDescriptor
            Get
                Dim found = Find(name)
                If found Is Nothing Then Throw New ArgumentException("No column " & name)
                Return found
            End Get
        End Property

        Friend Function Find(ByVal name As String) As GridColumnDescriptor
            Return Me.FirstOrDefault(Function(c) String.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function
    End Class

    ''' <summary>Names of columns, compared without case.</summary>
    Public Class GridNameCollection
        Inherits System.Collections.ObjectModel.Collection(Of String)

        Public Overloads Sub Remove(ByVal name As String)
            Dim i = IndexOf(name)
            If i >= 0 Then RemoveAt(i)
        End Sub

        Public Overloads Function IndexOf(ByVal name As String) As Integer
            For i = 0 To Count - 1
                If String.Equals(Me(i), name, StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Return -1
        End Function
    End Class

    Public Class GridSummaryColumnDescriptor
        Public Property Name As String
        Public Property DataMember As String
        ''' <summary>Such as "{Sum:### ##0.00}": the sum, in that .NET format.</summary>
        Public Property Format As String = "{Sum}"
        ''' <summary>
        ''' Only stored: the grid here always sums the DataMember, whatever the type, while
        ''' Syncfusion's SummaryType chooses the kind of summary, such as a count.
        ''' </summary>
        Public Property SummaryType As Syncfusion.Grouping.SummaryType
        Public ReadOnly Property Appearance As New GridTableCellAppearance
    End Class

    Public Class GridSummaryRowDescriptor
        Public Sub New(ByVal name As String, ByVal title As String, ByVal column As GridSummaryColumnDescriptor)
            Me.Name = name
            Me.Title = title
            SummaryColumns.Add(column)
        End Sub

        Public ReadOnly Property Name As String
        Public ReadOnly Property Title As String
        Public ReadOnly Property SummaryColumns As New List(Of GridSummaryColumnDescriptor)
        Public ReadOnly Property Appearance As New GridTableCellAppearance
    End Class

    Public Class ExpressionFieldDescriptor
        ''' <summary>
        ''' The type argument is dropped here, while Syncfusion's descriptor keeps it as the result
        ''' type of the computed field.
        ''' </summary>
        Public Sub New(ByVal name As String, ByVal expression As String, ByVal type As String)
            Me.Name = name
            Me.Expression = expression
        End Sub

        Public ReadOnly Property Name As String
        Public ReadOnly Property Expression As String
    End Class

    Public Class ExpressionFieldDescriptorCollection
        Inherits List(Of ExpressionFieldDescriptor)

        Friend Overloads Function Find(ByVal name As String) As ExpressionFieldDescriptor
            Return Me.FirstOrDefault(Function(f) String.Equals(f.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function
    End Class

    Public Class GridTableDescriptor
        Private myGroupedColumns As New GridNameCollection
        Private mySummaryRows As New List(Of GridSummaryRowDescriptor)

        Public ReadOnly Property Columns As New GridColumnDescriptorCollection
        Public ReadOnly Property VisibleColumns As New GridNameCollection
        Public ReadOnly Property ExpressionFields As New ExpressionFieldDescriptorCollection
        Public ReadOnly Property Appearance As New GridTableCellAppearance
        ''' <summary>
        ''' AllowEdit, AllowNew and AllowRemove are only stored, because this grid is always
        ''' read-only. Syncfusion's grid lets records be edited, added and removed when these are
        ''' True.
        ''' </summary>
        Public Property AllowEdit As Boolean
        Public Property AllowNew As Boolean
        Public Property AllowRemove As Boolean

        ''' <summary>The columns the records are grouped by, nested in the order added. Nothing clears them.</summary>
        Public Property GroupedColumns As GridNameCollection
            Get
                Return myGroupedColumns
            End Get
            Set(ByVal value As GridNameCollection)
                myGroupedColumns = If(value, New GridNameCollection)
            End Set
        End Property

        ''' <summary>Shown under each group and under the whole table. Nothing clears them.</summary>
        Public Property SummaryRows As List(Of GridSummaryRowDescriptor)
            Get
                Return mySummaryRows
            End Get
            Set(ByVal value As List(Of GridSummaryRowDescriptor))
                mySummaryRows = If(value, New List(Of GridSummaryRowDescriptor))
            End Set
        End Property
    End Class

    Public Class GridTableOptions
        Public Property AllowSortColumns As Boolean
        ''' <summary>
        ''' Only stored: the view here always selects one whole row, while Syncfusion's grid uses
        ''' this mode to decide how many records can be selected.
        ''' </summary>
        Public Property ListBoxSelectionMode As SelectionMode = SelectionMode.One
        Public Property ListBoxSelectionColorOptions As GridListBoxSelectionColorOptions
        Public Property AllowSelection As GridSelectionFlags
    End Class

    Public Enum GridListBoxSelectionColorOptions
        None
        ApplySelectionColor
    End Enum

    Public Class GridGroupOptions
        Public Property ShowCaption As Boolean = True
        Public Property ShowFilterBar As Boolean
        Public Property ShowAddNewRecordBeforeDetails As Boolean
        Public Property ShowAddNewRecordAfterDetails As Boolean
    End Class

    Public Class GridTableModel
        Public Class ModelOptions
            Public Property AlphaBlendSelectionColor As Color
        End Class

        Public Class ModelProperties
            ''' <summary>A frame around the printed grid.</summary>
            Public Property PrintFrame As Boolean = True
            ''' <summary>Prints without colours.</summary>
            Public Property BlackWhite As Boolean
        End Class

        Public ReadOnly Property Options As New ModelOptions
        Public ReadOnly Property Properties As New ModelProperties
    End Class

    Public Class GridTable
        Public Property DefaultRecordRowHeight As Integer = 20
        Public Property DefaultColumnHeaderRowHeight As Integer = 22
        Public Property DefaultCaptionRowHeight As Integer = 20
        Public Property DefaultSummaryRowHeight As Integer = 20
        Public ReadOnly Property Appearance As New GridTableCellAppearance
        ''' <summary>The record of the current cell; it stays when the current cell moves to a caption or a
        ''' summary row.</summary>
        Public Property CurrentRecord As Syncfusion.Grouping.Record

        ''' <summary>Groups are always shown expanded.</summary>
        Public Sub ExpandAllGroups()
        End Sub
    End Class

    Public Class GridTableControl
        Friend Sub New(ByVal grid As GridGroupingControl)
            Me.Grid = grid
        End Sub

        Friend ReadOnly Property Grid As GridGroupingControl

        Public ReadOnly Property Table As GridTable
            Get
                Return Grid.Table
            End Get
        End Property
    End Class

    Public Class GridGroupDropArea
        ''' <summary>
        ''' Only stored: this stub has no drop area, while Syncfusion's lets a column header be
        ''' dragged onto it to group by that column.
        ''' </summary>
        Public Property Visible As Boolean
    End Class

    Public Class GridTableControlCellClickEventArgs
        Inherits EventArgs
        Public ReadOnly Property TableControl As GridTableControl
        Public ReadOnly Property Inner As GridCellClickEventArgs

        Friend Sub New(ByVal tableControl As GridTableControl, ByVal inner As GridCellClickEventArgs)
            Me.TableControl = tableControl
            Me.Inner = inner
        End Sub
    End Class

    Public Class GridTableControlControlEventArgs
        Inherits EventArgs
        Public ReadOnly Property TableControl As GridTableControl

        Friend Sub New(ByVal tableControl As GridTableControl)
            Me.TableControl = tableControl
        End Sub
    End Class

    Public Delegate Sub GridTableControlCellClickEventHandler(ByVal sender As Object, ByVal e As GridTableControlCellClickEventArgs)
    Public Delegate Sub GridTableControlControlEventHandler(ByVal sender As Object, ByVal e As GridTableControlControlEventArgs)

    Friend Enum GridShownRowKind
        ColumnHeader
        Caption
        Record
        Summary
    End Enum

    ''' <summary>One row as the grid shows it; the printout and the Excel export read these.</summary>
    Friend Class GridShownRow
        Friend Kind As GridShownRowKind
        Friend Level As Integer
        Friend Texts() As String
        Friend Values() As Object
        Friend Record As Syncfusion.Grouping.Record
        Friend Summary As GridSummaryRowDescriptor
    End Class

End Namespace

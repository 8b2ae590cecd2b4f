' Stand-in for the settings, enums and small value types of Syncfusion's grid (a paid product that
' no registry here serves). Only what the program sets or reads; most are plain settings that the
' stand-in grid (GridGroupingControl.vb) uses where Windows Forms has the like.

Namespace Syncfusion.Windows.Forms

    Public Enum GridVisualStyles
        Metro
        Office2016Colorful
        Office2016White
    End Enum

End Namespace

Namespace Syncfusion.Drawing

    ''' <summary>A solid fill, as the summary rows' interiors use it.</summary>
    Public Class BrushInfo
        Private ReadOnly myColor As Color

        Public Sub New(ByVal color As Color)
            myColor = color
        End Sub

        Friend ReadOnly Property BackColor As Color
            Get
                Return myColor
            End Get
        End Property
    End Class

End Namespace

Namespace Syncfusion.Grouping

    Public Enum EngineOptimizations
        None
        DisableCounters
    End Enum

    Public Enum SummaryType
        DoubleAggregate
    End Enum

    ''' <summary>One record of the grid: a row of its DataTable, with the expression fields computed.</summary>
    Public Class Record
        Friend ReadOnly Row As DataRow
        Friend ReadOnly Descriptor As Syncfusion.Windows.Forms.Grid.Grouping.GridTableDescriptor

        Friend Sub New(ByVal row As DataRow, ByVal descriptor As Syncfusion.Windows.Forms.Grid.Grouping.GridTableDescriptor)
            Me.Row = row
            Me.Descriptor = descriptor
        End Sub

        Public Function GetValue(ByVal fieldName As String) As Object
            Dim expression = Descriptor.ExpressionFields.Find(fieldName)
            If expression Is Nothing Then Return Row(fieldName)
            ' The expressions the program gives add and subtract fields, such as "([Jan] +[Fev])";
            ' an empty field counts as 0.
            Dim total As Double = 0
            For Each m As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(expression.Expression, "([+-]?)[\s(]*\[([^\]]+)\]")
                Dim value = GetValue(m.Groups(2).Value)
                If Not IsDBNull(value) AndAlso value IsNot Nothing Then total += If(m.Groups(1).Value = "-", -1, 1) * Convert.ToDouble(value)
            Next
            Return total
        End Function
    End Class

End Namespace

Namespace Syncfusion.Windows.Forms.Grid

    Public Enum GridShowCurrentCellBorder
        AlwaysVisible
        GrayWhenLostFocus
    End Enum

    Public Enum GridHorizontalAlignment
        Left
        Center
        Right
    End Enum

    Public Enum GridVerticalAlignment
        Top
        Middle
        Bottom
    End Enum

    <Flags>
    Public Enum GridSelectionFlags
        None = 0
        Row = 1
        AlphaBlend = 2
    End Enum

    Public Enum GridShowButtons
        Hide
        Show
    End Enum

    Public Enum GridComboSelectionOptions
        None
    End Enum

    Public Class GridFontInfo
        Private ReadOnly myFont As Font

        Public Sub New(ByVal font As Font)
            myFont = font
        End Sub

        Friend Function ToFont(ByVal fallback As Font) As Font
            Return If(myFont, fallback)
        End Function
    End Class

    ''' <summary>The settings of a kind of cell.</summary>
    Public Class GridStyleInfo
        Public Property HorizontalAlignment As GridHorizontalAlignment = GridHorizontalAlignment.Left
        Public Property VerticalAlignment As GridVerticalAlignment = GridVerticalAlignment.Middle
        Public Property Format As String = ""
        Public Property ShowButtons As GridShowButtons
        Public Property Font As GridFontInfo
        Public Property Interior As Syncfusion.Drawing.BrushInfo
        Public Property AutoCompleteInEditMode As GridComboSelectionOptions
    End Class

    Public Class GridCellClickEventArgs
        Inherits EventArgs
        Public ReadOnly Property RowIndex As Integer
        Public ReadOnly Property ColIndex As Integer

        Friend Sub New(ByVal rowIndex As Integer, ByVal colIndex As Integer)
            Me.RowIndex = rowIndex
            Me.ColIndex = colIndex
        End Sub
    End Class

    Public NotInheritable Class GridUtil
        Private Sub New()
        End Sub

        Public Shared Function CenterPoint(ByVal rect As Rectangle) As Point
            Return New Point(rect.Left + rect.Width \ 2, rect.Top + rect.Height \ 2)
        End Function
    End Class

End Namespace

Namespace Syncfusion.GridHelperClasses

    ''' <summary>Shows the grid's filter bar: a row above the records where text typed under a column keeps
    ''' only the records whose shown value in that column starts with it, without case.</summary>
    Public Class GridDynamicFilter
        Public Sub WireGrid(ByVal grid As Syncfusion.Windows.Forms.Grid.Grouping.GridGroupingControl)
            grid.FilterWired = True
        End Sub
    End Class

End Namespace

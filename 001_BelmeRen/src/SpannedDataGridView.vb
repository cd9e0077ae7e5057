Namespace SpannedDataGridView

    ''' <summary>
    ''' Span of a cell over the cells to its right (ColumnSpan) and below (RowSpan): the first cell
    ''' paints over the whole area and the cells it covers paint nothing.
    ''' </summary>
    Friend Module SpanHelper
        ''' <summary>
        ''' Marks each ISpanCell in the area that starts at Cell and is ColumnSpan wide and RowSpan
        ''' tall as covered by Cell. The area is cut at the grid's last row and column. For a cell
        ''' at row 2, column 1 with ColumnSpan 3 and RowSpan 2, it covers rows 2-3 and columns 1-3:
        ''' five cells besides itself.
        ''' </summary>
        Friend Sub SetSpan(ByVal Cell As DataGridViewCell, ByVal ColumnSpan As Integer, ByVal RowSpan As Integer)
            Dim Grid As DataGridView = Cell.DataGridView
            ' A cell not yet in a grid has no neighbours, so the call does nothing. The span takes
            ' effect only when a span property is set after the cell is in a grid.
            If Grid Is Nothing Then Return
            For r As Integer = Cell.RowIndex To Math.Min(Cell.RowIndex + RowSpan, Grid.Rows.Count) - 1
                For c As Integer = Cell.ColumnIndex To Math.Min(Cell.ColumnIndex + ColumnSpan, Grid.Columns.Count) - 1
                    Dim Covered As ISpanCell = TryCast(Grid.Rows(r).Cells(c), ISpanCell)
                    ' Cells of other types inside the area are passed over and keep painting
                    ' themselves.
                    If Covered IsNot Nothing AndAlso Covered IsNot Cell Then Covered.OwnerCell = Cell
                Next
            Next
        End Sub

        ''' <summary>
        ''' Widens the owner's bounds by each visible column its span reaches and heightens them by
        ''' each row. With ColumnSpan 2, an owner 100 wide and a next column 80 wide paint as 180
        ''' wide. A hidden column adds nothing, while every row adds its height.
        ''' </summary>
        Friend Function SpanBounds(ByVal Cell As DataGridViewCell, ByVal Bounds As Rectangle, ByVal ColumnSpan As Integer, ByVal RowSpan As Integer) As Rectangle
            Dim Grid As DataGridView = Cell.DataGridView
            ' Counting starts at the next index because the bounds already hold the owner cell's
            ' own size.
            For c As Integer = Cell.ColumnIndex + 1 To Math.Min(Cell.ColumnIndex + ColumnSpan, Grid.Columns.Count) - 1
                If Grid.Columns(c).Visible Then Bounds.Width += Grid.Columns(c).Width
            Next
            For r As Integer = Cell.RowIndex + 1 To Math.Min(Cell.RowIndex + RowSpan, Grid.Rows.Count) - 1
                Bounds.Height += Grid.Rows(r).Height
            Next
            Return Bounds
        End Function

    End Module

    ''' <summary>
    ''' Lets SetSpan mark covered cells without knowing whether they are text or check box cells.
    ''' </summary>
    Friend Interface ISpanCell
        Property OwnerCell As DataGridViewCell
    End Interface

    Public Class DataGridViewTextBoxCellEx
        Inherits DataGridViewTextBoxCell
        Implements ISpanCell

        Private m_ColumnSpan As Integer = 1
        Private m_RowSpan As Integer = 1
        ''' <summary>
        ''' Nothing for a cell that paints itself; otherwise the cell whose span area contains this
        ''' one.
        ''' </summary>
        Friend Property OwnerCell As DataGridViewCell Implements ISpanCell.OwnerCell

        ''' <summary>
        ''' Setting either span re-marks the covered area at once. The default of 1 covers only the
        ''' cell itself.
        ''' </summary>
        Public Property ColumnSpan As Integer
            Get
                Return m_ColumnSpan
            End Get
            Set(value As Integer)
                m_ColumnSpan = value
                SetSpan(Me, m_ColumnSpan, m_RowSpan)
            End Set
        End Property

        Public Property RowSpan As Integer
            Get
                Return m_RowSpan
            End Get
            Set(value As Integer)
                m_RowSpan = value
                SetSpan(Me, m_ColumnSpan, m_RowSpan)
            End Set
        End Property

        Protected Overrides Sub Paint(graphics As Graphics, clipBounds As Rectangle, cellBounds As Rectangle, rowIndex As Integer, cellState As DataGridViewElementStates, value As Object, formattedValue As Object, errorText As String, cellStyle As DataGridViewCellStyle, advancedBorderStyle As DataGridViewAdvancedBorderStyle, paintParts As DataGridViewPaintParts)
            ' A covered cell paints nothing, so the owner's larger painting shows through its
            ' area.
            If OwnerCell IsNot Nothing Then Return
            Dim Bounds As Rectangle = SpanBounds(Me, cellBounds, m_ColumnSpan, m_RowSpan)
            ' The clip is set to the span area, and Bounds is passed as both the clip and the cell
            ' bounds, so the base paint fills the merged area. ResetClip afterwards lets the
            ' following cells paint normally.
            graphics.SetClip(Bounds)
            MyBase.Paint(graphics, Bounds, Bounds, rowIndex, cellState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts)
            graphics.ResetClip()
        End Sub
    End Class

    ''' <summary>
    ''' Same span logic as the text box cell. The check box is drawn by the base class within the
    ''' merged bounds.
    ''' </summary>
    Public Class DataGridViewCheckBoxCellEx
        Inherits DataGridViewCheckBoxCell
        Implements ISpanCell

        Private m_ColumnSpan As Integer = 1
        Private m_RowSpan As Integer = 1
        Friend Property OwnerCell As DataGridViewCell Implements ISpanCell.OwnerCell

        Public Property ColumnSpan As Integer
            Get
                Return m_ColumnSpan
            End Get
            Set(value As Integer)
                m_ColumnSpan = value
                SetSpan(Me, m_ColumnSpan, m_RowSpan)
            End Set
        End Property

        Public Property RowSpan As Integer
            Get
                Return m_RowSpan
            End Get
            Set(value As Integer)
                m_RowSpan = value
                SetSpan(Me, m_ColumnSpan, m_RowSpan)
            End Set
        End Property

        Protected Overrides Sub Paint(graphics As Graphics, clipBounds As Rectangle, cellBounds As Rectangle, rowIndex As Integer, cellState As DataGridViewElementStates, value As Object, formattedValue As Object, errorText As String, cellStyle As DataGridViewCellStyle, advancedBorderStyle As DataGridViewAdvancedBorderStyle, paintParts As DataGridViewPaintParts)
            If OwnerCell IsNot Nothing Then Return
            Dim Bounds As Rectangle = SpanBounds(Me, cellBounds, m_ColumnSpan, m_RowSpan)
            graphics.SetClip(Bounds)
            MyBase.Paint(graphics, Bounds, Bounds, rowIndex, cellState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts)
            graphics.ResetClip()
        End Sub
    End Class

    ''' <summary>
    ''' A column whose template is the spanning text cell, so the rows it creates get
    ''' DataGridViewTextBoxCellEx cells.
    ''' </summary>
    Public Class DataGridViewTextBoxColumnEx
        Inherits DataGridViewColumn

        Public Sub New()
            MyBase.New(New DataGridViewTextBoxCellEx)
        End Sub
    End Class

    ''' <summary>
    ''' Same as the text column, with the spanning check box cell as template.
    ''' </summary>
    Public Class DataGridViewCheckBoxColumnEx
        Inherits DataGridViewColumn

        Public Sub New()
            MyBase.New(New DataGridViewCheckBoxCellEx)
        End Sub
    End Class

End Namespace

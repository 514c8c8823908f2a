' Stands in for FarPoint Spread's sheet (FarPoint.Win.Spread.SheetView) with its cells, columns and
' column header: the sheet's rows and columns are those of a Windows Forms DataGridView.
Imports System.ComponentModel
Imports FarPoint.Win.Spread.CellType

''' <summary>
''' Rows and columns are numbered from 0. A new or reset sheet has no rows and no columns; SetArray
''' adds what the array needs.
''' </summary>
Public Class SheetView
    Implements ISupportInitialize

    Friend WithEvents Grid As New DataGridView With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False}
    Friend Spread As FpSpread

    Public Property SheetName As String

    Public ReadOnly Property ColumnHeader As New ColumnHeader(Me)

    Public Property RowCount As Integer
        Get
            Return Grid.RowCount
        End Get
        Set(value As Integer)
            Grid.RowCount = value
        End Set
    End Property

    ''' <summary>
    ''' New columns hold spread cells, which a combo cell type turns into drop-down lists.
    ''' </summary>
    Public Property ColumnCount As Integer
        Get
            Return Grid.ColumnCount
        End Get
        Set(value As Integer)
            Do While Grid.ColumnCount > value
                Grid.Columns.RemoveAt(Grid.ColumnCount - 1)
            Loop
            Do While Grid.ColumnCount < value
                Grid.Columns.Add(New DataGridViewColumn(New SpreadCell) With {.SortMode = DataGridViewColumnSortMode.NotSortable})
            Loop
        End Set
    End Property

    Public ReadOnly Property Cells(row As Integer, column As Integer) As Cell
        Get
            Return New Cell(Grid, row, column, row, column)
        End Get
    End Property

    Public ReadOnly Property Cells(row As Integer, column As Integer, row2 As Integer, column2 As Integer) As Cell
        Get
            Return New Cell(Grid, row, column, row2, column2)
        End Get
    End Property

    Public ReadOnly Property Columns(column As Integer) As Column
        Get
            Return New Column(Grid.Columns(column))
        End Get
    End Property

    Public Sub Reset()
        Grid.Rows.Clear()
        Grid.Columns.Clear()
    End Sub

    Public Function GetText(row As Integer, column As Integer) As String
        Return Cells(row, column).Text
    End Function

    Public Sub SetText(row As Integer, column As Integer, value As String)
        Cells(row, column).Text = value
    End Sub

    ''' <summary>
    ''' Puts the array's values into the cells from (row, column) on, adding rows and columns where
    ''' the sheet is too small.
    ''' </summary>
    Public Sub SetArray(row As Integer, column As Integer, value As Object(,))
        ColumnCount = Math.Max(ColumnCount, column + value.GetLength(1))
        RowCount = Math.Max(RowCount, row + value.GetLength(0))
        For intRow As Integer = 0 To value.GetLength(0) - 1
            For intColumn As Integer = 0 To value.GetLength(1) - 1
                Grid.Rows(row + intRow).Cells(column + intColumn).Value = value(intRow, intColumn)
            Next
        Next
    End Sub

    Public Sub SetMultipleRowHeights(row As Integer, count As Integer, height As Integer)
        For intRow As Integer = row To row + count - 1
            Grid.Rows(intRow).Height = height
        Next
    End Sub

    ''' <summary>
    ''' Sorts the rows on the text of one column; with showIndicator the column header shows the
    ''' direction.
    ''' </summary>
    Public Function SortRows(column As Integer, ascending As Boolean, showIndicator As Boolean) As Boolean
        Grid.Sort(Grid.Columns(column), If(ascending, ListSortDirection.Ascending, ListSortDirection.Descending))
        If Not showIndicator Then Grid.Columns(column).HeaderCell.SortGlyphDirection = SortOrder.None
        Return True
    End Function

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
    End Sub

    Public Sub EndInit() Implements ISupportInitialize.EndInit
    End Sub

    ' A click on a combo cell that is not locked opens its list.
    Private Sub Grid_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles Grid.CellClick
        If e.RowIndex < 0 OrElse e.ColumnIndex < 0 OrElse Cells(e.RowIndex, e.ColumnIndex).CellType Is Nothing OrElse Grid.CurrentCell.ReadOnly Then Exit Sub
        If Grid.BeginEdit(True) Then DirectCast(Grid.EditingControl, ComboBox).DroppedDown = True
    End Sub

    Private Sub Grid_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) Handles Grid.EditingControlShowing
        Dim cboEditor As ComboBox = TryCast(e.Control, ComboBox)
        If cboEditor Is Nothing Then Exit Sub
        RemoveHandler cboEditor.DropDownClosed, AddressOf Editor_DropDownClosed
        AddHandler cboEditor.DropDownClosed, AddressOf Editor_DropDownClosed
    End Sub

    ''' <summary>
    ''' Once the list has closed, the chosen item is committed to the cell and the edit ends before
    ''' the spread tells its form, so the form may set the cell's text and cell types itself.
    ''' </summary>
    Private Sub Editor_DropDownClosed(sender As Object, e As EventArgs)
        Grid.BeginInvoke(New MethodInvoker(
            Sub()
                Dim objCell As DataGridViewCell = Grid.CurrentCell
                If objCell Is Nothing OrElse Not Grid.IsCurrentCellInEditMode Then Exit Sub
                Grid.EndEdit()
                If Spread IsNot Nothing Then Spread.OnComboCloseUp(objCell.RowIndex, objCell.ColumnIndex)
            End Sub))
    End Sub
End Class

''' <summary>
''' The sheet's one row of column headers.
''' </summary>
Public Class ColumnHeader
    Private ReadOnly m_objSheet As SheetView

    Friend Sub New(objSheet As SheetView)
        m_objSheet = objSheet
    End Sub

    Public ReadOnly Property Cells(row As Integer, column As Integer) As Cell
        Get
            Return New Cell(m_objSheet.Grid, -1, column, -1, column)
        End Get
    End Property
End Class

''' <summary>
''' One cell or a block of cells (row -1 is the column header). Setting a property sets it on every
''' cell of the block; reading it reads the first cell.
''' </summary>
Public Class Cell
    Private ReadOnly m_objGrid As DataGridView
    Private ReadOnly m_intRow, m_intColumn, m_intRow2, m_intColumn2 As Integer

    Friend Sub New(objGrid As DataGridView, intRow As Integer, intColumn As Integer, intRow2 As Integer, intColumn2 As Integer)
        m_objGrid = objGrid
        m_intRow = intRow
        m_intColumn = intColumn
        m_intRow2 = intRow2
        m_intColumn2 = intColumn2
    End Sub

    Private Function GridCells() As List(Of DataGridViewCell)
        Dim colCells As New List(Of DataGridViewCell)
        For intRow As Integer = m_intRow To m_intRow2
            For intColumn As Integer = m_intColumn To m_intColumn2
                colCells.Add(If(intRow < 0, m_objGrid.Columns(intColumn).HeaderCell, m_objGrid.Rows(intRow).Cells(intColumn)))
            Next
        Next
        Return colCells
    End Function

    Public Property Text As String
        Get
            Return Convert.ToString(GridCells()(0).Value)
        End Get
        Set(value As String)
            GridCells().ForEach(Sub(objCell) objCell.Value = value)
        End Set
    End Property

    ''' <summary>
    ''' A locked cell cannot be edited.
    ''' </summary>
    Public Property Locked As Boolean
        Get
            Return GridCells()(0).ReadOnly
        End Get
        Set(value As Boolean)
            GridCells().ForEach(Sub(objCell) objCell.ReadOnly = value)
        End Set
    End Property

    Public Property BackColor As System.Drawing.Color
        Get
            Return GridCells()(0).Style.BackColor
        End Get
        Set(value As System.Drawing.Color)
            GridCells().ForEach(Sub(objCell) objCell.Style.BackColor = value)
        End Set
    End Property

    Public Property HorizontalAlignment As CellHorizontalAlignment
        Get
            Return CType(Math.Max(0, Array.IndexOf(m_arrAlignments, GridCells()(0).Style.Alignment)), CellHorizontalAlignment)
        End Get
        Set(value As CellHorizontalAlignment)
            GridCells().ForEach(Sub(objCell) objCell.Style.Alignment = m_arrAlignments(value))
        End Set
    End Property
    Private Shared ReadOnly m_arrAlignments As DataGridViewContentAlignment() = {DataGridViewContentAlignment.NotSet, DataGridViewContentAlignment.MiddleLeft, DataGridViewContentAlignment.MiddleCenter, DataGridViewContentAlignment.MiddleRight}

    ''' <summary>
    ''' A combo cell type makes the cells drop-down lists; they keep their text, lock and style.
    ''' </summary>
    Public Property CellType As ComboBoxCellType
        Get
            Return DirectCast(GridCells()(0), SpreadCell).CellType
        End Get
        Set(value As ComboBoxCellType)
            GridCells().ForEach(Sub(objCell) DirectCast(objCell, SpreadCell).CellType = value)
        End Set
    End Property
End Class

Public Class Column
    Private ReadOnly m_objColumn As DataGridViewColumn

    Friend Sub New(objColumn As DataGridViewColumn)
        m_objColumn = objColumn
    End Sub

    Public Property Visible As Boolean
        Get
            Return m_objColumn.Visible
        End Get
        Set(value As Boolean)
            m_objColumn.Visible = value
        End Set
    End Property

    Public Property Width As Single
        Get
            Return m_objColumn.Width
        End Get
        Set(value As Single)
            m_objColumn.Width = CInt(value)
        End Set
    End Property

    ''' <summary>
    ''' With AllowAutoSort a click on the column header sorts the rows on this column.
    ''' </summary>
    Public Property AllowAutoSort As Boolean
        Get
            Return m_objColumn.SortMode = DataGridViewColumnSortMode.Automatic
        End Get
        Set(value As Boolean)
            m_objColumn.SortMode = If(value, DataGridViewColumnSortMode.Automatic, DataGridViewColumnSortMode.NotSortable)
        End Set
    End Property
End Class

''' <summary>
''' A text cell, or with a combo cell type a drop-down list whose choices are the items of the cell
''' type's ListControl when the user opens it (so a list filled after the cell type was given counts).
''' It draws its own text, as Spread shows it at any row height: Mono's grid draws none in a row
''' lower than the font's line with its margins.
''' </summary>
Friend Class SpreadCell
    Inherits DataGridViewTextBoxCell

    Friend CellType As ComboBoxCellType

    Protected Overrides Sub Paint(graphics As Graphics, clipBounds As Rectangle, cellBounds As Rectangle, rowIndex As Integer, cellState As DataGridViewElementStates, value As Object, formattedValue As Object, errorText As String, cellStyle As DataGridViewCellStyle, advancedBorderStyle As DataGridViewAdvancedBorderStyle, paintParts As DataGridViewPaintParts)
        MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts And Not DataGridViewPaintParts.ContentForeground)
        If (paintParts And DataGridViewPaintParts.ContentForeground) = 0 OrElse IsInEditMode Then Exit Sub
        Dim flgAlignment As TextFormatFlags = If(cellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter, TextFormatFlags.HorizontalCenter, If(cellStyle.Alignment = DataGridViewContentAlignment.MiddleRight, TextFormatFlags.Right, TextFormatFlags.Left))
        TextRenderer.DrawText(graphics, Convert.ToString(formattedValue), cellStyle.Font, cellBounds, If((cellState And DataGridViewElementStates.Selected) <> 0, cellStyle.SelectionForeColor, cellStyle.ForeColor),
                              flgAlignment Or TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)
    End Sub

    Public Overrides ReadOnly Property EditType As Type
        Get
            Return If(CellType Is Nothing, MyBase.EditType, GetType(DataGridViewComboBoxEditingControl))
        End Get
    End Property

    Public Overrides Sub InitializeEditingControl(rowIndex As Integer, initialFormattedValue As Object, dataGridViewCellStyle As DataGridViewCellStyle)
        If CellType Is Nothing Then
            MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
            Exit Sub
        End If
        Dim cboEditor As ComboBox = DirectCast(DataGridView.EditingControl, ComboBox)
        cboEditor.DropDownStyle = ComboBoxStyle.DropDownList
        cboEditor.Items.Clear()
        If CellType.ListControl IsNot Nothing Then cboEditor.Items.AddRange(CellType.ListControl.Items.Cast(Of Object).ToArray())
        cboEditor.SelectedItem = initialFormattedValue
    End Sub
End Class

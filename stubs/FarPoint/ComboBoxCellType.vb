' Stands in for FarPoint Spread's combo box cell type (FarPoint.Win.Spread.CellType.ComboBoxCellType).

Namespace CellType

    ''' <summary>
    ''' A drop-down list cell type: the items of ListControl are the choices of each cell that has it.
    ''' </summary>
    Public Class ComboBoxCellType
        Public Property ListControl As ListBox
    End Class

End Namespace

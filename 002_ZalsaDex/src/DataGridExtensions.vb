Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media

''' <summary>
''' Useful function to quickly retrieve DataGrid's row or cell elements.
''' </summary>
Public Module DataGridExtensions
    ''' <summary>
    ''' Find a Child control from a parent control.
    ''' </summary>
    ''' <param name="parent">parent control.</param>
    ''' <returns>Child control corresponding to parameter type.</returns>
    Function GetVisualChild(Of T As Visual)(ByVal parent As Visual) As T
        Dim child As T = Nothing
        Dim numVisuals As Integer = VisualTreeHelper.GetChildrenCount(parent)

        ' Depth-first, returning the first T at any depth, or Nothing when there is none.
        For i As Integer = 0 To numVisuals - 1
            Dim v As Visual = CType(VisualTreeHelper.GetChild(parent, i), Visual)
            child = TryCast(v, T)
            If child Is Nothing Then
                child = GetVisualChild(Of T)(v)
            End If
            If child IsNot Nothing Then
                Exit For
            End If
        Next

        Return child
    End Function

    ''' <summary>
    ''' Get the DataGridRow Control of a DataGrid with its specified index. The row is instanciated if not present.
    ''' </summary>
    ''' <param name="grid">DataGrid component.</param>
    ''' <param name="index">Index of the DataGridRow.</param>
    ''' <returns>DataGridRow control of the index specified.</returns>
    Function GetRow(ByVal grid As DataGrid, ByVal index As Integer) As DataGridRow
        ' ContainerFromIndex returns Nothing for a row that virtualization has not generated yet.
        Dim row As DataGridRow = CType(grid.ItemContainerGenerator.ContainerFromIndex(index), DataGridRow)
        If row Is Nothing Then
            ' The layout pass and the scroll force the row to be generated; the grid visibly
            ' scrolls to it. An index outside the items throws here.
            grid.UpdateLayout()
            grid.ScrollIntoView(grid.Items(index))
            row = CType(grid.ItemContainerGenerator.ContainerFromIndex(index), DataGridRow)
        End If

        Return row
    End Function
    ''' <summary>
    ''' Get the DataGridCell Control of a DataGrid with its specified row and column index. The cell is instanciated if not present.
    ''' </summary>
    ''' <param name="grid">DataGrid component.</param>
    ''' <param name="row">DataGridRow object.</param>
    ''' <param name="column">Column index.</param>
    ''' <returns>DataGridCell control at row/column of the DataGridRow specified.</returns>
    Function GetCell(ByVal grid As DataGrid, ByVal row As DataGridRow, ByVal column As Integer) As DataGridCell
        If row IsNot Nothing Then
            Dim presenter As DataGridCellsPresenter = GetVisualChild(Of DataGridCellsPresenter)(row)
            ' A row not yet templated has no cells presenter, so the cell's column is scrolled
            ' into view to build it. column must then be a valid index into grid.Columns.
            If presenter Is Nothing Then
                grid.ScrollIntoView(row, grid.Columns(column))
                presenter = GetVisualChild(Of DataGridCellsPresenter)(row)
            End If

            Dim cell As DataGridCell = CType(presenter.ItemContainerGenerator.ContainerFromIndex(column), DataGridCell)
            Return cell
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Get the DataGridCell Control of a DataGrid with its specified row and column index. The cell is instanciated if not present.
    ''' </summary>
    ''' <param name="grid">DataGrid component.</param>
    ''' <param name="row">DataGridRow index.</param>
    ''' <param name="column">Column index.</param>
    ''' <returns>DataGridCell control at row/column of the DataGridRow specified.</returns>
    Public Function GetCell(ByVal grid As DataGrid, ByVal row As Integer, ByVal column As Integer) As DataGridCell
        ' GetRow may scroll the grid to bring the row into existence.
        Dim rowContainer As DataGridRow = ZalsaDex.GetRow(grid, row)
        Return ZalsaDex.GetCell(grid, rowContainer, column)
    End Function

End Module

Imports System.Windows
Imports MathNet.Numerics.LinearAlgebra

''' <summary>
''' Swaps two rows or two columns of a MathNet dense double matrix in place, going through a
''' temporary vector; if any call fails, a message box is shown and the same exception is rethrown
''' to the caller.
''' </summary>
Module LinearMath

    '''<summary>
    ''' swap two rows in a double denseMatrix
    '''</summary>
    Public Sub SwapRows(ByRef matrix1 As [Double].DenseMatrix, row1 As Integer, row2 As Integer)
        Try
            ' Row1 is held aside before SetRow overwrites it, so the second SetRow can write it
            ' into row2.
            Dim temp As Vector(Of Double) = matrix1.Row(row1)
            matrix1.SetRow(row1, matrix1.Row(row2))
            matrix1.SetRow(row2, temp)
        Catch ex As Exception
            ValretroBox.Show("aaa", "", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
            ' The bare Throw keeps the original exception and its stack trace for the caller.
            Throw
        End Try
    End Sub

    '''<summary>
    ''' swap two columns in a double denseMatrix
    '''</summary>
    Public Sub SwapColumns(ByRef matrix1 As [Double].DenseMatrix, column1 As Integer, column2 As Integer)
        Try
            Dim temp As Vector(Of Double) = matrix1.Column(column1)
            matrix1.SetColumn(column1, matrix1.Column(column2))
            matrix1.SetColumn(column2, temp)
        Catch ex As Exception
            ValretroBox.Show("aaa", "", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
            Throw
        End Try
    End Sub

End Module

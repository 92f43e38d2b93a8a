''' <summary>
''' Holds a lookup table: the row key values, the column key values, and a matrix of doubles, kept
''' as the references passed in.
''' </summary>
<Serializable>
Public Class FloorWeightDict
    Public RowValues As List(Of Double)
    Public ColValues As List(Of Double)
    Public DataMatrix(,) As Double

    Public Sub New(_RowValues As List(Of Double), _ColValues As List(Of Double), _DataMatrix As Double(,))
        RowValues = _RowValues
        ColValues = _ColValues
        DataMatrix = _DataMatrix
    End Sub
End Class

''' <summary>
''' Holds damper nesting settings: the gap, the segment counts across width and length, and the
''' width margin.
''' </summary>
<Serializable>
Public Class ClsDampNest
    Public Property Gap As Double
    Public Property Num_Seg_Width As Integer
    Public Property Num_Seg_Length As Integer
    Public Property Margin_Width As Double

    Public Sub New()

    End Sub
End Class

<Serializable>
Public Class ClsDampNest_Collection
    Inherits List(Of ClsDampNest)

End Class

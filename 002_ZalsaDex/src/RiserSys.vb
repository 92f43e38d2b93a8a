''' <summary>
''' Builds a riser that owns a liner, which starts with its Include flag off, and then includes the
''' riser itself. The second constructor also sets the parent and dimensions.
''' </summary>
<Serializable>
Public Class RiserSys
    Inherits ClsRiser

    Private _Liner As ClsLiner
    Public Property Liner As ClsLiner
        Get
            Return _Liner
        End Get
        Set(value As ClsLiner)
            _Liner = value
        End Set
    End Property
    Public Sub New()
        Dim L As New ClsLiner
        L.Parent = Me
        L.Include = Units.Boolean.From.All(False)
        Liner = L

        Defaults()
        Include.Value = True
    End Sub
    Public Sub New(StackHt As Double, OD As Double, Thk As Double, CA As Double, Matl As String, _Parent As Object)
        Dim L As New ClsLiner
        L.Parent = Me
        L.Include = Units.Boolean.From.All(False)
        Liner = L

        Defaults()
        Include.Value = True
        Parent = _Parent
        ' Dimensions come last, after Parent is set, and receive this riser as their owner.
        Dims = New RiserDims.ClsRiserDims(StackHt, OD, Thk, CA, Matl, Me)

    End Sub
End Class

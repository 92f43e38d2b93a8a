''' <summary>
''' ClsAllow_STS is a plain serializable holder for allowable-stress values and their inputs, with
''' no logic of its own, and ClsAllow_STS_Collection is an empty list of such records.
''' </summary>
<Serializable>
Public Class ClsAllow_STS

    Public Property Td As Double
    Public Property Scl As Double
    Public Property Scl_Eqn As String
    Public Property Sbl As Double
    Public Property Scc As Double

    Public Property Leor As Double
    Public Property Y As Double
    Public Property Ks As Double
    Public Property K As Double
    Public Property FoE10 As Double
    Public Property FoE28 As Double

End Class

<Serializable>
Public Class ClsAllow_STS_Collection
    Inherits List(Of ClsAllow_STS)

    Sub New()
    End Sub

End Class

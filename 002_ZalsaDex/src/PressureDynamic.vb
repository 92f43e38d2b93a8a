''' <summary>
''' Numerator is Phi*Pst*Mk and Denominator is Phi^2*M, recomputed on each read (Phi 2, Pst 3, Mk 4,
''' M 5 give 24 and 20); the class itself never sets n or Pdyn.
''' </summary>
<Serializable()>
Public Class PressureDynamic
    Public Property Phi As Double
    Public Property Pst As Double
    Public Property Mk As Double
    Public Property M As Double

    Sub New(_Phi As Double, _Pst As Double, _Mk As Double, _M As Double)
        Phi = _Phi
        Pst = _Pst
        Mk = _Mk
        M = _M

    End Sub

    ReadOnly Property Numerator As Double
        Get
            Return Phi * Pst * Mk
        End Get
    End Property

    ReadOnly Property Denominator As Double
        Get
            Return Phi ^ 2 * M
        End Get
    End Property

    Public n As Double
    Public Pdyn As Double

End Class

''' <summary>
''' Describes one elevation segment with values at its two ends. Ds is the segment height and Phi is
''' the mean of the two end values; PhiDs combines them into a segment contribution, either squared
''' or absolute, and returns 0 for any segment whose CorLenIndex is zero.
''' </summary>
<Serializable>
Public Class EuroPhiData

    Public TopEl As Double
    Public BotEl As Double
    Public TopPhi As Double
    Public BotPhi As Double
    Public CorLenIndex As Integer


    Public ReadOnly Property Ds As Double
        Get
            Return TopEl - BotEl
        End Get
    End Property

    Public ReadOnly Property Phi As Double
        Get
            Return 0.5 * (TopPhi + BotPhi)
        End Get
    End Property

    ''' <summary>
    ''' Example: TopPhi=0.4, BotPhi=0.2 and Ds=2 give Phi=0.3, so the squared form returns 0.18 and
    ''' the absolute form returns 0.6.
    ''' </summary>
    Public Function PhiDs(IsSquared As Boolean) As Double
        If CorLenIndex.IsNotZero Then
            Return If(IsSquared, Phi ^ 2 * Ds, Math.Abs(Phi) * Ds)
        Else
            Return 0.0
        End If
    End Function

    Public Sub New()

    End Sub

    Public Sub New(_TopEl As Double, _BotEl As Double, _TopPhi As Double, _BotPhi As Double, _corLenIndex As Integer)
        TopEl = _TopEl
        BotEl = _BotEl
        TopPhi = _TopPhi
        BotPhi = _BotPhi
        CorLenIndex = _corLenIndex
    End Sub

End Class

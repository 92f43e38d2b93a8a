''' <summary>
''' Class for calculating Nat Frequency
''' </summary>
<Serializable()> Public Class ClsCalculateNatFrequency

#Region "Variables"

    'Indicates the RO Values Sent for Calculation
    Property N_Height As Double
    Property N_Length As Double
    Property N_Section As Integer

#End Region

#Region "Overloads Constructor"

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Stores the three values as given, with no check on sign or range.
    ''' </summary>
    Public Sub New(_N_Height As Double, _N_Length As Double, _N_Section As Integer)
        N_Height = _N_Height
        N_Length = _N_Length
        N_Section = _N_Section
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Builds a new instance holding the same three values. All three are value types, so the copy
    ''' shares no state with the original. Friend limits callers to the same assembly.
    ''' </summary>
    Friend Function Clone() As ClsCalculateNatFrequency
        Return New ClsCalculateNatFrequency With {.N_Height = N_Height, .N_Length = N_Length, .N_Section = N_Section}
    End Function

#End Region

End Class

<Serializable>
Partial Public Class ASMEFlangeDishedHead
    ''' <summary>
    ''' Length for the numerator, which Tr converts to inches, so the unit it arrives in does not
    ''' matter.
    ''' </summary>
    Private L As Units.Length
    Private E As Units.Dimensionless
    Private Sa As Parameter
    Private P As Units.Stress
    Private CA As Units.Length

    Public Sub New(_L_in As Units.Length, _E As Units.Dimensionless, _Sa As Parameter, _P As Units.Stress, _CA As Units.Length)
        L = _L_in
        E = _E
        Sa = _Sa
        P = _P
        CA = _CA
    End Sub

    ''' <summary>
    ''' Returns the required thickness as a Parameter in inches, with the formula text and its
    ''' inputs attached for display.
    ''' </summary>
    Public Function Tr() As Parameter
        Dim CollectPre As New ClsOutput_Collection
        ' P, L, Sa and E are listed as pre-output; CA is not, although it is added to the result.
        CollectPre.Add(P, L, Sa, E)

        ' The corrosion allowance is added after the 0.885 factor, not scaled by it. Example:
        ' P=100, L=120, Sa=15000, E=1: 0.885*12000/14990=0.708, plus 0.125 gives 0.833 in.
        Return New Parameter(Html.Subscript("T", "r"),
                             String.Format("Required Head Thickness: 0.885•{0}•{1}/({2}•{3}-0.1•{4})+{5}",
                                           P, L, Sa, E, P, CA),
                             0.885 * ((P.PSI * L.Inches) / ((Sa * E.Places3) - (0.1 * P.PSI))) + CA.Inches,
                             PublicUnits.Unit.Length.In_mm,
                             "ENGLISH") With {.OutputPre = CollectPre}
    End Function
End Class

<Serializable>
Partial Public Class ASMEEllipticalHead
    ''' <summary>
    ''' Diameter, which Tr reads through Inches, so any length unit works despite the constructor's
    ''' _D_ft name.
    ''' </summary>
    Private D As Units.Length
    Private E As Units.Dimensionless
    ''' <summary>
    ''' Allowable stress, held as a Parameter and multiplied directly with E in the denominator.
    ''' </summary>
    Private Sa As Parameter
    Private P As Units.Stress
    Private CA As Units.Length
    Public Sub New(_D_ft As Units.Length, _E As Units.Dimensionless, _Sa As Parameter, _P As Units.Stress, _CA As Units.Length)
        D = _D_ft
        E = _E
        Sa = _Sa
        P = _P
        CA = _CA
    End Sub

    Public Function Tr() As Parameter
        Dim CollectPre As New ClsOutput_Collection
        ' Collects the four formula inputs to show before the result; CA is left out here even
        ' though the formula text includes it.
        CollectPre.Add(P, D, Sa, E)

        ' D is used in inches whatever unit it came in. Example: P=100 psi, D=120 in, Sa=15000,
        ' E=1, CA=0.125: 12000/29980=0.400, plus 0.125 gives 0.525 in.
        Return New Parameter(Html.Subscript("T", "r"),
                             String.Format("Required Head Thickness: {0}•{1}/(2•{2}•{3}-0.2•{4})+{5}",
                                           P, D, Sa, E, P, CA),
                             (P.PSI * D.Inches / (2 * Sa * E.Places3 - 0.2 * P.PSI)) + CA.Inches,
                             PublicUnits.Unit.Length.In_mm,
                             "ENGLISH") With {.OutputPre = CollectPre}
    End Function

End Class

<Serializable>
Partial Public Class ASMEHemisphericalHead
    ''' <summary>
    ''' Length that Tr reads through Inches, so the caller may pass it in any length unit.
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
    ''' Works out the thickness from the formula and then adds CA in inches without scaling it; the
    ''' Parameter carries the display unit In_mm and the ENGLISH tag.
    ''' </summary>
    Public Function Tr() As Parameter
        Dim CollectPre As New ClsOutput_Collection
        ' Stores P, L, Sa and E as pre-output on the result through OutputPre, so they can be
        ' shown ahead of it.
        CollectPre.Add(P, L, Sa, E)

        ' Same form as the elliptical head but with L. Example: P=100, L=60, Sa=15000, E=1:
        ' 6000/29980=0.200, plus 0.125 gives 0.325 in.
        Return New Parameter(Html.Subscript("T", "r"),
                             String.Format("Required Head Thickness: {0}•{1}/(2•{2}•{3}-0.2•{4})+{5}",
                                           P, L, Sa, E, P, CA),
                             (P.PSI * L.Inches / (2 * Sa * E.Places3 - 0.2 * P.PSI)) + CA.Inches,
                             PublicUnits.Unit.Length.In_mm,
                             "ENGLISH") With {.OutputPre = CollectPre}
    End Function
End Class

''' <summary>
''' Computes an allowable axial compressive stress from yield stress, elastic modulus and
''' slenderness, using an inelastic formula up to the transition slenderness Cc and an elastic
''' formula beyond it.
''' </summary>
<Serializable>
Public Module AISC_Functions

    Public Function AISCAllowAxial(Fy As Double, E As Double, Slend As Double) As Double
        Dim Cc As Single
        Dim Fa As Double
        Dim Fac As Double

        ' At Slend = Cc the divisor reaches 5/3+3/8−1/8 = 23/12, which matches the elastic
        ' branch's factor.
        Cc = (2 * Math.PI ^ 2 * E / Fy) ^ 0.5
        If Slend <= Cc Then
            Fa = ((1 - Slend ^ 2 / (2 * Cc ^ 2)) * Fy)
            Fac = (5 / 3 + 3 * Slend / (8 * Cc) - Slend ^ 3 / (8 * Cc ^ 3))
            AISCAllowAxial = Fa / Fac
        Else
            ' Euler buckling stress divided by a fixed 23/12 factor of safety.
            AISCAllowAxial = (12 * Math.PI ^ 2 * E) / (23 * Slend ^ 2)
        End If
    End Function

End Module

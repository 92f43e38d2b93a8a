' Scales the force coefficient and sets the Case B eccentricity for solid freestanding signs,
' writing each intermediate value to an output collection. ProcessDoubleFaced changes the caller's
' Cf_AB only for double-faced signs, multiplying it by the factor from CaseAB_Cf_Factor. Both
' calculations branch on DoubleFaced and on a ratio of T to B and s.
Imports ZalsaDex

''' <summary>
''' Represents the analysis of Pt 3 of A716 Free Standing Walls and Solid Freestanding Walls
''' Chapter 27, Part 1, Sect 27.3.4
''' </summary>
<Serializable>
Public Class A716_MWFRS_SolidSign
    Inherits ClsMWFRSSolidSignBase

    ''' <summary>
    ''' Subscripted labels are built once per instance and placed inside the output names and
    ''' formula text.
    ''' </summary>
    Private ReadOnly _Rmax As Object = Html.Subscript("R", "max")
    Private ReadOnly _Rmin As Object = Html.Subscript("R", "min")
    Private ReadOnly _Cf As Object = Html.Subscript("C", "f")
    Private ReadOnly _CfFac As Object = Html.Subscript("C", "f_fac")
    Protected Overrides Sub ProcessDoubleFaced(SolidSign As ClsSolidSign, ByRef Cf_AB As Double, ByVal Output As ClsOutput_Collection)
        If SolidSign.DoubleFaced Then
            Output.AddBlank()
            Output.AddLine("Double-Faced Checks for Sign:", , , 12)
            Dim ra As Double = CaseAB_Cf_Factor(SolidSign, Output)
            ' Cf_AB is ByRef, so the scaled value goes back to the caller; for example, R=0.5
            ' gives a factor of 1-0.133•0.5=0.9335.
            Cf_AB *= ra
            Output.Add(New Parameter($"{_Cf}", $"Multiply {_Cf} by {_CfFac}", Cf_AB, PublicUnits.Unit.None.Places3))
        End If
    End Sub

    Protected Overrides Function CaseB_eccentricity(SolidSign As ClsSolidSign, Optional Output As ClsOutput_Collection = Nothing) As Double
        'Commentary C27.3.4-1
        Dim R As Double
        If SolidSign.DoubleFaced Then
            ' The ratio divides by the larger of B and s; for example, T=2, B=10 and s=8 give
            ' R=0.2, so e=0.2-0.05=0.15.
            R = SolidSign.T.Feet / Math.Max(SolidSign.B.Feet, SolidSign.S.Feet)
            Output?.Add($"{_Rmax}", "T / Max(B, s)", R, PublicUnits.Unit.None.Places3)

            ' At R=0.4 the formula gives 0.1, and any R above 0.4 takes e=0.2.
            If R <= 0.4 Then
                CaseB_eccentricity = 0.2 - 0.25 * R
                Output?.Add("e", $"Double-Faced & {_Rmax}≤0.4: (0.2-0.25•{_Rmax})", CaseB_eccentricity, PublicUnits.Unit.None.Places3)
            Else
                CaseB_eccentricity = 0.2
                Output?.Add("e", $"Double-Faced & {_Rmax}>0.4: 0.2", CaseB_eccentricity, PublicUnits.Unit.None.Places3)
            End If
        Else
            CaseB_eccentricity = 0.2
            Output?.Add("e", $"Not Double Faced, Case B eccentricity is 0.2", CaseB_eccentricity, PublicUnits.Unit.None.Places4)
        End If
    End Function

    Private Function CaseAB_Cf_Factor(SolidSign As ClsSolidSign, Optional Output As ClsOutput_Collection = Nothing) As Double
        'Commentary C27.3.4-2
        Dim R As Double
        If SolidSign.DoubleFaced Then
            ' The ratio divides by the smaller of B and s. A zero divisor with T above zero gives
            ' positive infinity, which falls to the factor of 1.
            R = SolidSign.T.Feet / Math.Min(SolidSign.B.Feet, SolidSign.S.Feet)
            Output?.Add($"{_Rmin}", "T / Min(B, s)", R, PublicUnits.Unit.None.Places3)
            ' At R=0.75 the factor is 1-0.09975=0.90025, and any larger R returns exactly 1.
            If R <= 0.75 Then
                CaseAB_Cf_Factor = 1 - 0.133 * R
                Output?.Add($"{_CfFac}", $"Double-Faced & {_Rmin}<=0.75: 1-0.133•{_Rmin}", CaseAB_Cf_Factor, PublicUnits.Unit.None.Places3)
            Else
                CaseAB_Cf_Factor = 1.0
                Output?.Add($"{_CfFac}", $"Double-Faced & {_Rmin}>0.75: 1", CaseAB_Cf_Factor, PublicUnits.Unit.None.Places3)
            End If
        Else
            ' A single-faced sign gets a factor of 1, which leaves Cf unchanged.
            CaseAB_Cf_Factor = 1
            Output?.Add($"{_CfFac}", "Since Not Double Faced Sign: 1", CaseAB_Cf_Factor, PublicUnits.Unit.None.Places4)
        End If
    End Function

End Class

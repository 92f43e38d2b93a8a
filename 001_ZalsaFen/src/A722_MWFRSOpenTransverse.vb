Imports ZalsaDex

''' <summary>
''' Computes the net design wind pressure on transverse frames of an open building and returns it as
''' a Parameter that carries the value, a symbol, a formula description and a unit. P wraps the four
''' supplied factors as Parameters, takes qh and Kd from ASCE.Standard, and multiplies them
''' together.
''' </summary>
Public Class A722_MWFRSOpenTransverse
    Inherits ClsMWFRSOpenTransverse

    Sub New()
        MyBase.New()

    End Sub


    ''' <summary>
    ''' The returned value is the product of all factors, and its description string interpolates
    ''' each Parameter in the same order, so a change to the formula must be made in both
    ''' expressions.
    ''' </summary>
    Public Overrides Function P(GCpf_windward As Double, GCpf_leeward As Double, Kb As Double, Ks As Double) As Parameter

        Dim Qh = ASCE.Standard.Qh(True)

        Dim Kd = ASCE.Standard.Kd(True, "")

        Dim GCpfw = New Parameter(GCpf_windward, Html.Subscript("GC", "pf_windward"),
            $"External pressure Coefficient {Ref.Ch28.Pt1.Figure.Brackets}",
            PublicUnits.Unit.None.Places3)


        Dim GCpfl = New Parameter(GCpf_leeward, Html.Subscript("GC", "pf_leeward"),
                    $"External pressure Coefficient {Ref.Ch28.Pt1.Figure.Brackets}",
                    PublicUnits.Unit.None.Places3)

        ' KB and KS scale the pressure directly: 1 leaves it unchanged and 0.5 halves it, so 17
        ' psf would become 8.5 psf.
        Dim KbP = New Parameter(Kb, Html.Subscript("K", "B"),
                    "Frame width reduction factor",
                    PublicUnits.Unit.None.Places3)

        Dim KsP = New Parameter(Ks, Html.Subscript("K", "S"),
                    "Shielding reduction factor",
                    PublicUnits.Unit.None.Places3)

        ' The net pressure has no internal pressure term. For example, qh = 20 psf, Kd = 0.85,
        ' windward 0.6 and leeward -0.4 with KB = KS = 1 give 20•0.85•1.0 = 17 psf.
        Return New Parameter(
            Qh * Kd * (GCpfw - GCpfl) * KbP * KsP, "p",
            $"{Qh}•{Kd}•({GCpfw}-{GCpfl})•{KbP}•{KsP}  {Ref.Ch28.Pt1.TransverseFramesEqn.Brackets}",
            PublicUnits.Unit.WindPress.Psf_KPa)

    End Function


End Class

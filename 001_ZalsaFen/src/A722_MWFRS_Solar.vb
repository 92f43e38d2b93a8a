' Derives solar panel pressure equalization factors and the roof zone list for rooftop solar
' arrays. Ga averages GaGap and GaH2. GaGap interpolates on the panel gap from Gap, and GaH2
' interpolates on panel height h2. Both interpolate between the area-based values from Calc_Ga1
' and Calc_Ga2, which read the area A.
Imports System.Math
Imports System.Windows
Imports System.Windows.Media
Imports ZalsaDex

Public Class A722_MWFRS_Solar
    Inherits A716_MWFRS_Solar

    ''' <summary>
    ''' Stores the inputs in inherited members, and the factor methods below read Solar from there.
    ''' </summary>
    Public Sub New(solarRoof As ClsSolarRoof, _Building As ClsBuilding, _a_dim As Double)
        Solar = solarRoof
        Building = _Building
        a_dim = _a_dim

    End Sub

    Protected Overrides Function GetZones() As List(Of String)

        ' Buildings taller than 60 use the Ch 30 Pt 3 component analysis for zones and all others
        ' use Pt 1. The height comes from the shared ASCE.Standard building, not from the Building
        ' passed to the constructor.
        Dim CCanal = New ClsA722_CC_Anal With {.CCType = If(ASCE.Standard.Building.Ht > 60, "Ch 30 Pt 3", "Ch 30 Pt 1")}

        Return CCanal.List_Zones(ASCE.Standard)

    End Function

    Protected Overrides Function Ga() As Units.Dimensionless
        Dim _Ga = New Units.Dimensionless(Me, Symbol:=Html.Subscript("γ", "a"),
                    Description:=$"Solar Panel Press Equalization Factor [{Ref.Ch29.Solar.EqualizationFig}]")

        ' Example: GaGap = 0.6 and GaH2 = 0.5 give a default of 0.55.
        _Ga.SetDefaultValue = Units.Dimensionless.From.Places3((GaGap.Value + GaH2.Value) / 2)
        Return _Ga
    End Function

    Protected Overrides Function Gap() As Units.Length
        Dim _Gap = New Units.Length(Me, Symbol:="Gap",
                    Description:=$"Min({Solar.Sc}, {Solar.Sr}) [{Solar.Sc}={Solar.Sc.DisplayUnit}, {Solar.Sr}={Solar.Sr.DisplayUnit}]")

        ' Sr and Sc are compared in inches, and the smaller one becomes the gap.
        _Gap.SetDefaultValue = Units.Length.From.Inches(Min(Solar.Sr.Inches.Value, Solar.Sc.Inches.Value))
        Return _Gap
    End Function

    Protected Overridable Function Calc_Ga1()
        ' Calc_Ga1 passes values 0.8 and 0.4, and Calc_Ga2 passes 0.6 and 0.4, for the same area
        ' breakpoints of 10 and 100 square feet.
        Return ChartVal(10, A.SquareFeet.Value, 100, 0.8, 0.4)
    End Function

    Protected Overridable Function Calc_Ga2()
        Return ChartVal(10, A.SquareFeet.Value, 100, 0.6, 0.4)
    End Function

    Protected Overrides Function GaGap() As Units.Dimensionless

        Dim _Ga = New Units.Dimensionless(Me, Symbol:=Html.SubscriptDouble("γ", "a", "Gap"),
                Description:=$"Solar Panel Press Equalization Factor for Gap [{Ref.Ch29.Solar.EqualizationFig}]")

        ' A gap of 0.25 in pairs with Calc_Ga1 and a gap of 0.75 in pairs with Calc_Ga2.
        _Ga.SetDefaultValue = Units.Dimensionless.From.Places3(Interpolate_LinLin(0.25, Gap.Inches, 0.75, Calc_Ga1, Calc_Ga2))

        Return _Ga

    End Function

    Protected Overrides Function GaH2() As Units.Dimensionless

        Dim _Ga = New Units.Dimensionless(Me, Symbol:=Html.SubscriptDouble("γ", "a", "H2"),
            Description:=$"Solar Panel Press Equalization Factor for H2 [{Ref.Ch29.Solar.EqualizationFig}]")

        ' Unlike GaGap, this value comes from a delegate, so h2 is read when the delegate runs
        ' rather than here. Heights up to 5 in use Calc_Ga2, and from 5 to 10 in the result moves
        ' from Calc_Ga2 toward Calc_Ga1.
        _Ga.BaseOverrideGet = Function() If(Solar.h2.Inches <= 5, Calc_Ga2, Interpolate_LinLin(5, Solar.h2.Inches, 10, Calc_Ga2, Calc_Ga1))


        Return _Ga
    End Function


    Protected Overrides ReadOnly Property NotesEqualizationFig As ClsOutput_Collection
        Get
            Dim d1 = Html.Subscript("d", "1")
            Dim d2 = Html.Subscript("d", "2")
            Dim h2 = Html.Subscript("h", "2")

            Dim Output = New ClsOutput_Collection
            Output.AddLine("Solar Panel Exposure Criteria:", Colors.Blue, HorizontalAlignment.Left, 12)
            Output.AddLineMulti("A panel is considered 'Exposed' if it meets the following criteria:")

            Output.AddLineMulti($"The distance {d1} to roof edge > 0.5h and at least one of these is met:")
            Output.AddLine($"        1) The distance to adjacent solar array {d1} is > 2•{h2}")
            Output.AddLine($"        2) The distance to adjacent panel {d2} > 2•{h2}")

            Output.AddBlank()

            Return Output.[With]()
        End Get
    End Property

End Class

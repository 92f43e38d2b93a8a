' Computes the required floor (flat head) thickness for a non-circular head from the spans,
' pressures, allowable stresses, shell thickness and corrosion allowance given to the constructor.
' Each private function builds a Parameter from the stored inputs and from the other functions: Rs
' feeds Trs, Trs feeds M, M feeds C, and the span ratio gives Z. Tr combines Z, C, the floor
' pressure and the floor stress and efficiency into a square-root formula, then adds CA. Nothing
' is cached, so every call recomputes the whole chain, and Tr attaches the inputs and intermediate
' values to its result as OutputPre.
<Serializable>
Partial Public Class ASMENonCircularFlatHead
    ''' <summary>
    ''' The spans are center-to-center dimensions. SpanShort sets both Rs and the multiplier in Tr,
    ''' while SpanLong only enters Z through the ratio SpanShort/SpanLong. CA is added unchanged
    ''' onto the final thickness.
    ''' </summary>
    Private SpanShort, SpanLong, Tshell, CA As Units.Length
    Private Efloor As Units.Dimensionless
    ''' <summary>
    ''' These are Parameters rather than unit values, so they enter the formulas through Parameter
    ''' arithmetic.
    ''' </summary>
    Private SaFloor, SaShell As Parameter
    Private PressureShell, PressureFloor As Units.Stress

    '        ASME                |       THIS CLASS     |
    ' _____________________________________________________________________________________________                               
    '|| s = span between center |   s = Shortest Span  |    Centerline-to-Centerline (Span) Dimension, in. (mm)                  
    '.                         .                       .                                                                        .                         
    '|| L = span between center |   d = Longest Span   |    Centerline-to-Centerline (Span) Dimension, in. (mm)                  
    '.                         .                       .                                                                        .   
    '|| E                       |      Efloor          |   P00088 Joint Efficiency of seamless shell                              .
    '|| Sa                      |      SaFloor         |   P00078 Allowable Stress of seamless Floor                              .
    '|| SaShell                 |      SaShell         |   P00073 Allowable Stress of seamless Shell                              .
    '|| Tshell                  |      Tshell          |   P00118 Thickness of the Shell                                          .
    '|| Pshell                  |      PressureShell   |   P00054 Shell Pressure                                                  .
    '|| Pfloor                  |      PressureFloor   |   P00054 Floor Pressure     -typically Pshell                            .

    Public Sub New(
                    _SpanShort As Units.Length,
                    _SpanLong As Units.Length,
                    _Efloor As Units.Dimensionless,
                    _SaFloor As Parameter,
                    _SaShell As Parameter,
                    _Tshell As Units.Length,
                    _PressureShell As Units.Stress,
                    _PressureFloor As Units.Stress,
                    _CA As Units.Length
                   )
        SpanShort = _SpanShort
        SpanLong = _SpanLong
        Efloor = _Efloor
        SaFloor = _SaFloor
        SaShell = _SaShell
        Tshell = _Tshell
        PressureShell = _PressureShell
        PressureFloor = _PressureFloor
        CA = _CA
    End Sub

#Region "Analytic Heirarchy"

    ''' <summary>
    ''' Non-circular head factor
    ''' </summary>
    Private Function Z() As Parameter
        ' The ratio is taken in feet, so the units cancel, and the result is capped at 2.5. For
        ' example, s/L = 0.5 gives 3.4 - 1.2 = 2.2, and s/L = 0.25 gives 2.8, which becomes 2.5.
        Return New Parameter(
            "Z",
            String.Format("Non-circular Head Factor: Max(2.5, 3.4-2.4•{0}/{1})", SpanShort, SpanLong),
            Math.Min(3.4 - 2.4 * (SpanShort.Feet / SpanLong.Feet), 2.5),
            PublicUnits.Unit.None.Places3,
            "ENGLISH"
        )
    End Function

    ''' <summary>
    ''' The shell radius is taken as half the short span in inches, so a 48 in span gives 24 in.
    ''' </summary>
    Private Function Rs() As Parameter
        Return New Parameter(
            Html.Subscript("R", "s"),
            "Inside Radius of Shell",
            SpanShort.Inches / 2,
            PublicUnits.Unit.Length.In_mm,
            "ENGLISH"
            )
    End Function

    ''' <summary>
    ''' The efficiency is fixed at 1 and does not come from Efloor.
    ''' </summary>
    Private Function Es() As Parameter
        Return New Parameter(
            Html.Subscript("E", "s"),
            "Joint Efficiency of seamless shell",
            1,
            PublicUnits.Unit.None.Places3,
            "ENGLISH"
            )
    End Function

    ''' <summary>
    ''' This uses the shell pressure, not the floor pressure, and the pressure in the denominator is
    ''' in psi. For example, 15 psi with Rs = 24 in, SaShell = 20000 and Es = 1 gives 360 / 19991,
    ''' about 0.018 in.
    ''' </summary>
    Private Function Trs() As Parameter
        Return New Parameter(
            Html.Subscript("T", "rs"),
            String.Format("Required Thickness of Seamless Shell: {0}•{1}/({2}•{3}-0.6*{4})", PressureShell, Rs, SaShell, Es, PressureShell),
            PressureShell * Rs / (SaShell * Es - 0.6 * PressureShell.PSI),
            PublicUnits.Unit.Length.In_mm,
            "ENGLISH"
        )
    End Function

    ''' <summary>
    ''' Tshell must be nonzero because it is the divisor. For example, 0.018 / 0.25 in gives m =
    ''' 0.072.
    ''' </summary>
    Private Function M() As Parameter
        Return New Parameter(
            "m",
            String.Format("Ratio: {0}/{1}", Trs, Tshell),
            Trs / Tshell.Inches,
            PublicUnits.Unit.None.Places3,
            "ENGLISH"
        )
    End Function


    ''' <summary>
    ''' The code clamps 0.33·m to the range 0.2 to 0.33. With m = 0.072 it gives 0.2, m = 0.9 gives
    ''' 0.297, and m = 1.2 gives 0.33.
    ''' </summary>
    Private Function C() As Parameter
        Return New Parameter(
            "C",
            "Head Attachment Factor: Max(0.2, 0.33•m)",
            Math.Max(0.2, Math.Min(0.33, 0.33 * M)),
            PublicUnits.Unit.None.Places3,
            "ENGLISH"
        )
    End Function

#End Region

    ''' <summary>
    ''' The value is s·(Z·C·Pfloor/(SaFloor·Efloor))^0.5 + CA. For example, with s = 48 in, Z = 2.2,
    ''' C = 0.2, Pfloor = 15 psi, SaFloor = 20000, Efloor = 1 and CA = 0.0625, this is 48·0.01817 +
    ''' 0.0625, about 0.935 in.
    ''' </summary>
    Public Function Tr() As Parameter
        Dim CollectPre As New ClsOutput_Collection
        CollectPre.Add(SpanShort,
                     SpanLong,
                     PressureShell,
                     Efloor,
                     SaShell,
                     SaFloor,
                     Trs,
                     Tshell,
                     M,
                     Z,
                     C)

        Return New Parameter(Html.Subscript("T", "r"),
                             String.Format("Required Floor Thickness: {0}•[{1}•{2}*{3}/({4}•{5})]{6}+{7}",
                                           SpanShort, Z, C, PressureFloor, SaFloor, Efloor, Html.Superscript("", "0.5"), CA),
                             (SpanShort.Inches) * (Z * C * (PressureFloor.PSI) / (SaFloor * Efloor.Places3)) ^ 0.5 + CA.Inches,
                             PublicUnits.Unit.Length.In_mm,
                             "ENGLISH") With {.OutputPre = CollectPre}
    End Function

End Class

' Checks a weld group against combined loads. It optionally shifts the applied loads for weld
' eccentricity, then resolves forces and moments into three orthogonal weld stresses using the
' section properties of a line-modulus object. It combines these into a resultant and compares
' that with an allowable derived from the weld tensile strength and a safety factor. A second
' check compares weld size with the thinner of the two joined parts, and both checks return Unity
' objects that carry their report fragments.
Imports System.Math
Imports ZalsaDex.Units

<Serializable> Partial Public Class ClsWeldStress
    Private ReadOnly TOCLevel As Integer
    Private ReadOnly tocEntry As String
    Private ReadOnly Description As String
    ''' <summary>
    ''' Weld tensile strength in psi; UnityRatio turns it into Fexx through Stress.From.PSI.
    ''' </summary>
    Private ReadOnly WeldUltStress As Double
    Private ReadOnly LineModulus As ClsLineModulus
    Private ReadOnly ThkAttach As Double
    Private ReadOnly ThkLug As Double
    ''' <summary>
    ''' Eccentricity in inches. UnityRatio multiplies it by kips to get kip-inch moments, and a
    ''' value of zero or less skips the load shift.
    ''' </summary>
    Private ReadOnly eWeld As Double
    Public Loads As New ClsPtLoad
    Public Nd As New Dimensionless(Me, Html.Subscript("N", "d"), "Safety Factor", Nothing, Sign.Signed, "Nd")
    ''' <summary>
    ''' Optional display form of the eccentricity; when set, it is listed ahead of the load table in
    ''' the report.
    ''' </summary>
    Public eWeldUnits As Length = Nothing
    Private Stressfx, Stressfy, Stressfz As Stress
    Private _StressTot As Stress
    Private _StressAllow As Stress

    Public Property StressTot As Stress
        Get
            ' Reading either the total or the allowable stress before UnityRatio has run triggers
            ' the full check, which also rewrites Loads for eccentricity.
            If _StressTot Is Nothing Then UnityRatio()
            Return _StressTot
        End Get
        Set(value As Stress)
            _StressTot = value
        End Set
    End Property

    Public Property StressAllow As Stress
        Get
            If _StressAllow Is Nothing Then UnityRatio()
            Return _StressAllow
        End Get
        Set(value As Stress)
            _StressAllow = value
        End Set
    End Property

    Public Sub New(_TOCLevel As Integer, _TOCEntry As String, _Description As String, _WeldUltStress As Double, _WeldLoads As ClsPtLoad, _LineModulus As ClsLineModulus, _ThkAttach As Double, _ThkLug As Double, _Nd As Double, _eweld As Double, Optional ByVal _eWeldUnits As Length = Nothing)
        TOCLevel = _TOCLevel
        tocEntry = _TOCEntry
        Description = _Description
        WeldUltStress = _WeldUltStress
        Loads = _WeldLoads
        LineModulus = _LineModulus
        ThkAttach = _ThkAttach
        ThkLug = _ThkLug
        ' Stored with three-place formatting; the allowable stress later divides by 1.2 times this
        ' value.
        Nd.Places3.Value = _Nd
        eWeld = _eweld
        eWeldUnits = _eWeldUnits
    End Sub
    ''' <summary>
    ''' Results are built in a fixed order: eccentric load shift, stress components chosen by the
    ''' weld's polar axis, resultant, allowable, then the ratio and PASS/FAIL. The shift edits Loads
    ''' in place, so each call subtracts eWeld•Fx from Mz again, while Mx is simply overwritten with
    ''' Fz•eWeld.
    ''' </summary>
    Public Function UnityRatio() As Unity

        'Outputs
        Dim Out_Collection As New ClsOutput_Collection

        'Shift the Applied Forces if Eccentrically Loaded
        If eWeld > 0 Then
            'Shift the Load
            Loads.Mz.KipInch.Value -= eWeld * Loads.Fx.Kips

            'My due to eccentricity in Z
            Loads.Mx.KipInch.Value = Loads.Fz.Kips * eWeld
            Out_Collection.Add("e", "Distance from Hole Center to centroid of weld group", eWeld, PublicUnits.Unit.Length.In_mm)
        End If

        'Set the Load Components
        Dim Fx As Force = Me.Loads.Fx
        Dim Fy As Force = Me.Loads.Fy
        Dim Fz As Force = Me.Loads.Fz

        Dim Mx As Moment = Me.Loads.Mx
        Dim My As Moment = Me.Loads.My
        Dim Mz As Moment = Me.Loads.Mz

        'Report
        If Not eWeldUnits Is Nothing Then
            Out_Collection.Add({eWeldUnits, Blank()})
        End If
        Out_Collection.AddEntries2Col({Fx, Mx, Fy, My, Fz, Mz})
        Out_Collection.AddBlank()

        'Unit Modulus
        Dim Sx As Volume = LineModulus.Sx
        Dim Sy As Volume = LineModulus.Sy
        Dim Sz As Volume = LineModulus.Sz
        Dim Aw As Area = LineModulus.Aw
        ' Angle used to split the torsional moment about the polar axis between the two in-plane
        ' directions, through Cos and Sin.
        Dim t As Angular = LineModulus.TorsionRadiusAngle
        Out_Collection.Add(LineModulus.Output)

        'Weld Stress Based On Axis Oriented Perpendicular to Plane of Weld
        Select Case LineModulus.Axis_Polar.ToUpper
            ' Moments and forces both enter by magnitude, so each term adds to
            ' its component. An axis other than X, Y or Z matches no case and leaves Stressfx,
            ' Stressfy and Stressfz as they were.
            Case "Z"
                ' For a Z polar axis with Fx=1000 lb, Aw=2 in², Mz=4000 lb-in, t=0 and Sz=4 in³,
                ' fx is 500 + 1000 = 1500 psi, and the Sin term in fy drops out.
                Stressfx = New Stress(Me, Html.Subscript("f", "xl"), $"Stress: {Fx}/{Aw}+{Mz}•Cos({t})/{Sz}", Nothing, Sign.Signed, "UnityRatio")
                Stressfx.SetDefaultValue = Stress.From.PSI(Abs(Fx.Pounds) / Aw.SquareInches + Mz.PoundInch.Value.Abs() * Cos(t.Radians) / Sz.CubicInches)

                Stressfy = New Stress(Me, Html.Subscript("f", "yl"), $"Stress: {Fy}/{Aw}+{Mz}•Sin({t})/{Sz}", Nothing, Sign.Signed, "UnityRatio")
                Stressfy.SetDefaultValue = Stress.From.PSI(Abs(Fy.Pounds) / Aw.SquareInches + Mz.PoundInch.Value.Abs() * Sin(t.Radians) / Sz.CubicInches)

                Stressfz = New Stress(Me, Html.Subscript("f", "zl"), $"Stress: {Fz}/{Aw}+{Mx}/{Sx}+{My}/{Sy}", Nothing, Sign.Signed, "UnityRatio")
                Stressfz.SetDefaultValue = Stress.From.PSI(Abs(Fz.Pounds) / Aw.SquareInches + Mx.PoundInch.Value.Abs() / Sx.CubicInches + My.PoundInch.Value.Abs() / Sy.CubicInches)

            Case "Y"
                ' For a Y polar axis, the moment about Y is split between x and z by the angle,
                ' and y picks up the two bending terms.
                Stressfx = New Stress(Me, Html.Subscript("f", "xl"), $"Stress: {Fx}/{Aw}+{My}•Cos({t})/{Sy}", Nothing, Sign.Signed, "UnityRatio")
                Stressfx.SetDefaultValue = Stress.From.PSI(Abs(Fx.Pounds) / Aw.SquareInches + My.PoundInch.Value.Abs() * Cos(t.Radians) / Sy.CubicInches)

                Stressfy = New Stress(Me, Html.Subscript("f", "yl"), $"Stress: {Fy}/{Aw}+{Mx}/{Sx}+{Mz}/{Sz}", Nothing, Sign.Signed, "UnityRatio")
                Stressfy.SetDefaultValue = Stress.From.PSI(Abs(Fy.Pounds) / Aw.SquareInches + Mx.PoundInch.Value.Abs() / Sx.CubicInches + Mz.PoundInch.Value.Abs() / Sz.CubicInches)

                Stressfz = New Stress(Me, Html.Subscript("f", "zl"), $"Stress: {Fz}/{Aw}+{My}*Sin({t})/{Sy}", Nothing, Sign.Signed, "UnityRatio")
                Stressfz.SetDefaultValue = Stress.From.PSI(Abs(Fz.Pounds) / Aw.SquareInches + My.PoundInch.Value.Abs() * Sin(t.Radians) / Sy.CubicInches)

            Case "X"
                ' For an X polar axis, the moment about X is split between y and z by the angle,
                ' and x picks up the two bending terms.
                Stressfx = New Stress(Me, Html.Subscript("f", "xl"), $"Stress: {Fx}/{Aw}+{My}/{Sy}+{Mz}/{Sz}", Nothing, Sign.Signed, "UnityRatio")
                Stressfx.SetDefaultValue = Stress.From.PSI(Abs(Fx.Pounds) / Aw.SquareInches + My.PoundInch.Value.Abs() / Sy.CubicInches + Mz.PoundInch.Value.Abs() / Sz.CubicInches)

                Stressfy = New Stress(Me, Html.Subscript("f", "yl"), $"Stress: {Fy}/{Aw}+{Mx}•Sin({t})/{Sx}", Nothing, Sign.Signed, "UnityRatio")
                Stressfy.SetDefaultValue = Stress.From.PSI(Abs(Fy.Pounds) / Aw.SquareInches + Mx.PoundInch.Value.Abs() * Sin(t.Radians) / Sx.CubicInches)

                Stressfz = New Stress(Me, Html.Subscript("f", "zl"), $"Stress: {Fz}/{Aw}+{Mx}*Cos({t})/{Sx}", Nothing, Sign.Signed, "UnityRatio")
                Stressfz.SetDefaultValue = Stress.From.PSI(Abs(Fz.Pounds) / Aw.SquareInches + Mx.PoundInch.Value.Abs() * Cos(t.Radians) / Sx.CubicInches)
        End Select

        'Resultant Axial Stress Modulus
        StressTot = New Stress(Me, Html.Subscript("f", "tot"), $"Total Stress:({Me.Stressfx.Superscript("2")}+{Me.Stressfy.Superscript("2")}+{Me.Stressfz.Superscript("2")}){Html.Superscript("", "0.5")}", Nothing, Sign.Signed, "UnityRatio")
        ' Square root of the sum of squares; fx=3000, fy=4000 and fz=0 psi give 5000 psi.
        StressTot.SetDefaultValue = Stress.From.PSI((Me.Stressfx.PSI ^ 2 + Me.Stressfy.PSI ^ 2 + Me.Stressfz.PSI ^ 2) ^ 0.5)

        'Allowable Stress
        Dim FexxStress As New Stress(Me, Html.Subscript("F", "exx"), "Nominal Weld Tensile Strength", Nothing, Sign.Signed, "UnityRatio") : FexxStress.SetDefaultValue = Stress.From.PSI(WeldUltStress)
        ' With Fexx=70000 psi and Nd=2, the allowable is 0.6•70000/2.4 = 17500 psi.
        StressAllow = New Stress(Me, Html.Subscript("F", "wa"), $"Allow: 0.6•{FexxStress}/(1.2•{Nd}) {Html.Subscript(Ref.Eqn & "3-55")}", Nothing, Sign.Signed, "UnityRatio") : StressAllow.SetDefaultValue = Stress.From.PSI(0.6 * FexxStress.PSI / (1.2 * Nd))

        'Unity
        UnityRatio = New Unity(Me, Html.Subscript("UR", "weld"), $"Unity Ratio: {StressTot}/{StressAllow}", Nothing, Sign.Signed, "UnityRatio") : UnityRatio.SetDefaultValue = Unity.From.Places3(StressTot.PSI / StressAllow.PSI)

        'PASS/FAIL
        If UnityRatio.Value <= 1.0 Then
            ' The comparison is inclusive, so a ratio of exactly 1.000 passes.
            Out_Collection.OutputResult = "PASS"
        Else
            Out_Collection.OutputResult = "FAIL"
        End If

        Dim Output As New ClsOutput_Collection
        ' The header line carries the PASS/FAIL word from the detail collection, which is then
        ' nested under it.
        Output.AddHdr(TOCLevel, tocEntry, Description, "", Out_Collection.OutputResult, System.Windows.HorizontalAlignment.Left, Nothing, 12, General.HTMLFontStyle.Bold)
        Output.Add(Out_Collection)
        ' Entries are listed in pairs so the two-column layout puts fx beside Fexx, fy beside the
        ' allowable, and fz beside the total.
        UnityRatio.EntriesPre.AddRange({Stressfx, FexxStress, Stressfy, StressAllow, Stressfz, StressTot, Blank()})
        UnityRatio.TwoColumns = True
        UnityRatio.OutputPre = Output.With()

    End Function

    ''' <summary>
    ''' Ratio of the weld size Twa from the line modulus to the thinner of the attachment and
    ''' component thicknesses, all in inches. Twa=0.25 with an attachment of 0.5 and a component of
    ''' 0.375 gives 0.25/0.375 = 0.667.
    ''' </summary>
    Public Function Size() As Unity
        ' This local shadows the field of the same name, so the field is read through Me.
        Dim ThkAttach As Length = New Length(Me, Html.Subscript("T", "attach"), "Thickness of attachment where component is welded", Nothing, Sign.Signed, "Size") With {.SetDefaultValue = Length.From.Inches(Me.ThkAttach)}
        Dim ThkComp As Length = New Length(Me, "T", "Thickness of component", Nothing, Sign.Signed, "Size") With {.SetDefaultValue = Length.From.Inches(Me.ThkLug)}

        'Minimum Thickness
        Dim ThkMin As Length = New Length(Me, Html.Subscript("T", "min"), $"Minimum Thickness: Min({ThkAttach}, {ThkComp})", Nothing, Sign.Signed, "Size")
        ThkMin.SetDefaultValue = Length.From.Inches(Math.Min(ThkComp.Inches, ThkAttach.Inches))

        Dim Out_Collection As New ClsOutput_Collection
        Out_Collection.Add({ThkAttach, ThkComp, ThkMin})

        'UnityRatio
        Size = New Unity(Me, Html.Subscript("UR", "size"), $"Weld ≤ Thinner of parts Joined:  {LineModulus.Twa}/[Min({ThkAttach}, {ThkComp})]", Nothing, Sign.Signed, "Size") With {.SetDefaultValue = Unity.From.Places3(LineModulus.Twa.Inches / Math.Min(ThkComp.Inches, ThkAttach.Inches))}
        Size.OutputPre = Out_Collection


        ' Leaves a blank line after the size check in the report.
        Dim output As New ClsOutput_Collection
        output.Add(Blank)
        Size.OutputPost = output
    End Function

End Class

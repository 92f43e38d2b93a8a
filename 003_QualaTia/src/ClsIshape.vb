Imports System.Security.Policy
Imports MathNet.Numerics
Imports ZalsaDex

<Serializable> Public Class ClsIshape
    Inherits ClsStressCheckBase

    ''' <summary>
    ''' Neither moment gets a value here; unless the caller sets both to non-zero values, Cb falls
    ''' back to 1.
    ''' </summary>
    Public Mstart As New Units.Moment(Me, Html.Subscript("M", "start"), "Minimum Moment")
    Public Mend As New Units.Moment(Me, Html.Subscript("M", "end"), "Maximum Moment")

#Region "Constructor"
    Public Sub New(_Lug As ILugBase)
        Lug = _Lug
    End Sub
#End Region

    ''' <summary>
    ''' The I-section only supplies allowables to ClsLugSectionProperties, which holds the ratios.
    ''' </summary>
    Public Overrides ReadOnly Property UnityRatio As Units.Unity
        Get
            Return New Units.Unity
        End Get
    End Property

#Region "I Section Properties"

    ''' <summary>
    ''' Flanges come from the lug's stiffeners and the web from the lug itself, matching the "Lug +
    ''' Stiffeners" labels below.
    ''' </summary>
    Private ReadOnly Property Bf As Units.Length
        Get
            Return Lug.Stiffeners.Ws.CopyTo(Me)
        End Get
    End Property

    Private ReadOnly Property Tf As Units.Length
        Get
            Return Lug.Stiffeners.Ts.CopyTo(Me)
        End Get
    End Property

    Private ReadOnly Property Tw As Units.Length
        Get
            Return Lug.T.CopyTo(Me)
        End Get
    End Property

    Public ReadOnly Property d As Units.Length
        Get
            ' The equation text also serves as the symbol; for example W1 = 6 and Tf = 0.5 give d
            ' = 7.
            Dim _eqn = $"{W1}+2•{Tf}"
            Dim _d As New Units.Length(Me, _eqn, $"Depth of I Section: {_eqn}") : _d.SetDefaultValue = Units.Length.From.Inches(W1.Inches + (2 * Tf.Inches))
            Return _d
        End Get
    End Property

    'Cross Sectional Area of Lug plus stiffeners
    Private Function Area() As Units.Area
        ' Two flanges plus the web between them; with Bf = 4, Tf = 0.5, d = 7 and Tw = 0.75 this
        ' gives 4 + 6·0.75 = 8.5 square inches.
        Dim _Area As New Units.Area(Me, Html.Subscript("A", "i"), $"Area of I section (Lug + Stiffeners)") : _Area.SetDefaultValue = Units.Area.From.SquareInches((Bf.Inches * Tf.Inches * 2) + ((d.Inches - (2 * Tf.Inches)) * Tw.Inches))
        Return _Area
    End Function

    'Strong Direction I (lug & stiffeners)
    Private Function Istrong() As Units.MomOfInertia
        Dim _DminusTfCompFlange = d.Inches - (2 * Tf.Inches)
        ' Web about its own centroid plus each flange's own term and a parallel-axis term, where
        ' (h+Tf)²/4 is the square of the distance to the flange centroid; with h = 6 this gives
        ' 13.5 + 2·(0.042 + 21.125) ≈ 55.83.
        Dim _Itrong As Double = ((_DminusTfCompFlange ^ 3 * Tw.Inches) / 12) + 2 * ((Tf.Inches ^ 3 * Bf.Inches) / 12 + ((Tf.Inches * Bf.Inches * (_DminusTfCompFlange + Tf.Inches) ^ 2) / 4))
        Dim _Istrong As New Units.MomOfInertia(Me, Html.Subscript("I", "s"), $"Strong Moment of Inertia of I Section (Lug + Stiffeners)") : _Istrong.SetDefaultValue = Units.MomOfInertia.From.InchesToFourth(_Itrong) : Return _Istrong
    End Function

    'Weak direction I (lug & stiffeners)
    Private Function Iweak() As Units.MomOfInertia
        ' Web turned on its side plus both flanges about their strong direction; with the same
        ' sizes this gives 0.21 + 5.33 ≈ 5.54.
        Dim _Iweak As New Units.MomOfInertia(Me, Html.Subscript("I", "w"), $"Weak Moment of Inertia of I Section (Lug + Stiffeners)") : _Iweak.SetDefaultValue = Units.MomOfInertia.From.InchesToFourth(((Tw.Inches ^ 3 * (d.Inches - (2 * Tf.Inches))) / 12) + (2 * Bf.Inches ^ 3 * Tf.Inches / 12))
        Return _Iweak
    End Function


    Private Function Jpolar() As Units.MomOfInertia
        ' Polar moment taken as the sum of the two axes, about 61.38 for the example section.
        Dim _Jpolar As New Units.MomOfInertia(Me, "J", $"Polar Moment of Inertia: {Istrong()}+{Iweak()}") : _Jpolar.SetDefaultValue = Units.MomOfInertia.From.InchesToFourth(Istrong.InchesToFourth + Iweak.InchesToFourth)
        Return _Jpolar
    End Function

    'radius of gyration for weak direction
    Private Function Rweak() As Units.Length
        ' Square root of Iweak over Area; for the example, √(5.54/8.5) ≈ 0.81.
        Dim _Rweak As New Units.Length(Me, Html.Subscript("R", "w"), $"Radius of Gyration Weak Dir: ({Iweak()}/{Area()}){Html.Superscript("", "0.5")}") : _Rweak.SetDefaultValue = Units.Length.From.Inches((Iweak.InchesToFourth / (Area().SquareInches)) ^ 0.5)
        Return _Rweak
    End Function

    Private Function Lp_Strong_Compact() As Units.Length
        ' Total flange area 2·Bf·Tf, inserted as a raw number into the equation text below.
        Dim _insideEqn = Bf.Inches * Tf.Inches * 2
        ' E and Fyld are both read in PSI, so their ratio carries no units; with E = 29,000,000
        ' and Fyld = 36,000, √805.6 ≈ 28.38, and Rw ≈ 0.81 gives about 40.3.
        Dim _eqnReg As New Units.Length(Me, Html.Subscript("L", "p1"), $"1.76•{Rweak()}({E}/{Fyld}){Html.Superscript("", "0.5")} {Html.Subscript($"{Ref.Eqn}3-7")}") : _eqnReg.SetDefaultValue = Units.Length.From.Inches(1.76 * Rweak.Value * (E.PSI / Fyld.PSI) ^ 0.5)
        Dim _eqn1 As Units.Length = _eqnReg
        ' Second bound 0.67·E/(Fyld·d/flange area); for the example, 19.43e6/(36,000·7/4) ≈ 308.
        Dim _eqn2 As New Units.Length(Me, Html.Subscript("L", "p_limit"), $"0.67•{E}/({Fyld}•{Me.d}/{_insideEqn})", , , "Lp_Strong_Compact") : _eqn2.SetDefaultValue = Units.Length.From.Inches(0.67 * E.PSI / (Fyld.PSI * d.Inches / _insideEqn))
        ' The smaller bound governs, about 40.3 for the example.
        Dim _Lp_Strong_Compact As New Units.Length(Me, Html.Subscript("L", "p"), $"Min({_eqn1}, {_eqn2}  {Html.Subscript($"{Ref.Eqn}3-7")}") : _Lp_Strong_Compact.SetDefaultValue = Units.Length.From.Inches(Math.Min(_eqn1.Inches, _eqn2.Inches))
        Return _Lp_Strong_Compact
    End Function

    Public Function Cb() As Units.Dimensionless
        Dim _eqnString As String
        Dim _result As Double
        ' Uses the moment ratio Mstart/Mend; a ratio of 0.5 gives 2.35, capped to 2.3, while −0.5
        ' gives 1.3.
        If Mstart.PoundInch.IsNotZero And Mend.PoundInch.IsNotZero Then
            _result = 1.75 + 1.05 * Mstart.PoundInch / Mend.PoundInch + 0.3 * (Mstart.PoundInch / Mend.PoundInch) ^ 2
            If _result > 2.3 Then _result = 2.3
            _eqnString = $"1.75+1.05({Mstart}/{Mend})+0.3•({Mstart}/{Mend}){Html.Superscript("", "2")}  ≤ 2.3  {Html.Subscript($"{Ref.Eqn}3-12")}"
        Else
            ' A zero at either end avoids division by zero, and Cb takes the unity value.
            _result = 1
            _eqnString = $"Conservatively taken as Unity {Html.Subscript($"{Ref.Sec}3-2.3.2")}"
        End If
        Dim _Cb As New Units.Dimensionless(Me, Html.Subscript("C", "b"), $"{_eqnString}") : _Cb.SetDefaultValue = Units.Dimensionless.From.Places3(_result) : _Cb.SetDefaultPlaces2 = True
        Return _Cb
    End Function

    Private Function Rt() As Units.Length

        'Rad of Gyration of Compression section Flange and 1/3 of Web
        Dim b As CommonUnit = Bf.Inches
        ' Depth of the compression T: the flange plus one third of the half-web below it; for the
        ' example, 0.5 + (3.5−0.5)/3 = 1.5, leaving a web stub r = 1.0 and an area of 2.75.
        Dim _ct = Tf.Inches + ((d.Inches / 2 - Tf.Inches) / 3)
        Dim tf_ As CommonUnit = Tf.Inches, tw_ As CommonUnit = Tw.Inches
        Dim r = _ct - tf_

        Dim _Area = b * tf_ + r * tw_

        ' Centroid distance measured from the web end of the T; for the example, 1.5 − 2.5/5.5 ≈
        ' 1.045.
        Dim _CofGc = _ct - (((_ct ^ 2 * tw_ + (tf_ ^ 2) * (b - tw_)) / (2 * (b * tf_ + r * tw_))))
        ' Inertia about that centroid: web to the web end, full flange width to the flange face,
        ' minus the overlap; a negative last bracket when the centroid sits inside the flange adds
        ' rather than subtracts. The example gives about 0.411.
        Dim _Ix = 1 / 3 * (tw_ * _CofGc ^ 3 + b * (_ct - _CofGc) ^ 3 - ((b - tw_) * (_ct - _CofGc - tf_) ^ 3))
        Dim _result = ((_Ix / _Area) ^ 0.5)
        ' A NaN result, such as from 0/0, is replaced by a small positive radius so the later
        ' divisions by Rt still produce numbers.
        If Double.IsNaN(_result) Then _result = 0.001
        Dim _Rt As New Units.Length(Me, Html.Subscript("r", "t"), "Rad of Gyration of Compression Flange & 1/3 of Comp web") : _Rt.SetDefaultValue = Units.Length.From.Inches(_result) : Return _Rt
    End Function

    Private Function Lr1() As Units.Length
        ' For the example, with Rt ≈ 0.387 and Cb = 1: √(3.19·0.1494·805.6) ≈ 19.6.
        Dim _eqnOutside = 3.19 * Rt.Inches ^ 2 * E.PSI * Cb.Value / Fyld.PSI
        Dim result = (_eqnOutside) ^ 0.5
        Dim _Lr1 As New Units.Length(Me, Html.Subscript("L", "r"), $"(3.19•{Rt.Superscript("2")}•{E}•{Cb}/{Fyld}){Html.Superscript("", "0.5")}   {Html.Subscript($"{Ref.Eqn}3-10")}") : _Lr1.SetDefaultValue = Units.Length.From.Inches(result)
        Return _Lr1
    End Function

    Private Function Lr2() As Units.Length
        ' With the same Cb, E and Fyld this is always √(17.59/3.19) ≈ 2.35 times Lr1, about 46 for
        ' the example.
        Dim _result = Rt.Inches * ((17.59 * E.PSI * Cb.Value) / Fyld.PSI) ^ 0.5
        Dim _Lr2 As New Units.Length(Me, Html.Subscript("L", "r"), $"{Rt}•(17.59•{E}•{Cb}/{Fyld}){Html.Superscript("", "0.5")} {Html.Subscript($"{Ref.Eqn}3-13")}") : _Lr2.SetDefaultValue = Units.Length.From.Inches(_result)
        Return _Lr2
    End Function

    Dim _Eqn As String
    Public ReadOnly Property Eqn As String
        Get
            ' _Eqn is set only inside Fb_Strong, so running it first makes the returned code match
            ' the current inputs.
            Call Fb_Strong()
            Return _Eqn
        End Get
    End Property

    Public Function Fb_Strong() As Units.Stress
        Dim _result As Double
        Dim _eqnString As String
        ' Bands are tested in order: below Lp, below Lr1, from Lr1 to Lr2, then beyond Lr2; the
        ' first match wins.
        If Lunbraced.Inches < Lp_Strong_Compact.Inches Then
            _result = 1.1 * Fyld.PSI / Nd.Value
            _eqnString = $"1.1•{Fyld}/{Nd} {Html.Subscript($"{Ref.Eqn}3.6")}"
            _Eqn = "3-6"
        ElseIf Lunbraced.Inches < Lr1.Inches Then
            _result = Fyld.PSI / Nd.Value
            _eqnString = $"{Fyld}/{Nd} {Html.Subscript($"{Ref.Eqn}3-9")}"
            _Eqn = "3-9"
        ElseIf (Lunbraced.Inches >= Lr1.Inches And Lunbraced.Inches <= Lr2.Inches) Then
            ' For Lb = 30 and Rt ≈ 0.387, (Lb/Rt)² ≈ 6022, which gives 1.1 − 216.8e6/925.1e6 ≈
            ' 0.866 times Fyld/Nd.
            _result = (1.1 - (Fyld.PSI * (Lunbraced.Inches / Rt.Inches) ^ 2 / (31.9 * E.PSI * Cb.Value))) * Fyld.PSI / Nd.Value
            ' The cap binds only when the subtracted term falls below 0.1.
            If _result > Fyld.PSI / Nd.Value Then _result = Fyld.PSI / Nd.Value
            _eqnString = $"[1.1-({Fyld}•({Lunbraced}/{Rt}){Html.Superscript("", "2")})/(31.9•{E}•{Cb})]•({Fyld}/{Nd}) ≤ {Fyld}/{Nd}"
            _Eqn = "3-14"
        Else
            ' Elastic buckling form, scaled by Cltb and capped at Fyld/Nd on the next line.
            _result = Cltb.Value * Math.PI ^ 2 * E.PSI * Cb.Value / (Nd.Value * (Lunbraced.Inches / Rt.Inches) ^ 2)
            If _result > Fyld.PSI / Nd.Value Then _result = Fyld.PSI / Nd.Value
            _eqnString = $"{Cltb}•({Html.Superscript("π", "2")}•{E}•{Cb})/({Nd}•({Lunbraced}/{Rt}){Html.Superscript("", "2")}) ≤ {Fyld}/{Nd} [{Cltb}=" & Format(Cltb.Value, "#.##") & $"] {Html.Subscript($"{Ref.Eqn}3-16")}"
            _Eqn = "3-16"
            Dim _r17Result = Cltb.Value * 0.66 * E.PSI * Cb.Value / (Nd * ((Lunbraced * d.Inches) / (Bf.Inches * Tf.Inches))) 'eqn 3-17
            If _r17Result > Fyld.PSI / Nd Then _r17Result = Fyld.PSI / Nd
            ' The larger of the two capped values governs, and the equation text and code switch
            ' to 3-17.
            If _r17Result > _result Then
                _result = _r17Result
                _eqnString = $"{Cltb}•0.66•{E}•{Cb}/({Nd}•({Lunbraced}•{d}/({Bf}•{Tf}))) ≤ {Fyld}/{Nd} {Html.Subscript($"{Ref.Eqn}3-17")} Largest Value"
                _Eqn = "3-17"
            End If
        End If
        Dim _Fb_Strong As New Units.Stress(Me, Html.Subscript("F", "bs"), $"Allow Strong Bend Stress: {_eqnString}") : _Fb_Strong.SetDefaultValue = Units.Stress.From.PSI(_result)
        Return _Fb_Strong
    End Function

    Public Function Cltb() As Units.Dimensionless
        ' For the example, 3·√(55.83/61.38) ≈ 2.86, and with Lb/Bf = 30/4 = 7.5 this gives about
        ' 0.38; a zero Lb makes the quotient infinite, so the minimum returns 1.
        Dim _result As Double = Math.Min((3 * ((Istrong.InchesToFourth / Jpolar.InchesToFourth) ^ 0.5)) / (Lunbraced.Inches / Bf.Inches), 1)
        ' A NaN, such as from 0/0, is treated as the unreduced factor 1.
        If Double.IsNaN(_result) Then _result = 1
        Dim _Cltb As New Units.Dimensionless(Me, Html.Subscript("C", "ltb"), $"Min[3•({Istrong}/{Jpolar}){Html.Superscript("", "0.5")}/({Lunbraced}/{Bf}), 1)") : _Cltb.SetDefaultValue = Units.Dimensionless.From.Places3(_result)
        Return _Cltb
    End Function

    'Weak axis bending allowable
    Public Function Fb_Weak() As Units.Stress
        Dim _result As Double
        Dim _eqnString As String
        ' Same bands as Fb_Strong except the 1.1 band below Lp, and _Eqn is left unchanged.
        If Lunbraced.Inches < Lr1.Inches Then
            _result = Fyld.PSI / Nd.Value
            _eqnString = $"{Fyld}/{Nd} {Html.Subscript($"{Ref.Eqn}3-9")}"
        ElseIf (Lunbraced.Inches >= Lr1.Inches And Lunbraced.Inches <= Lr2.Inches) Then
            _result = (1.1 - (Fyld.PSI * (Lunbraced.Inches / Rt.Inches) ^ 2 / (31.9 * E.PSI * Cb.Value))) * Fyld.PSI / Nd.Value
            If _result > Fyld.PSI / Nd.Value Then _result = Fyld.PSI / Nd.Value
            _eqnString = $"[1.1-({Fyld}•({Lunbraced}/{Rt}){Html.Superscript("", "2")})/(31.9•{E}•{Cb})]•({Fyld}/{Nd}) ≤ {Fyld}/{Nd}"
        Else
            _result = Cltb.Value * Math.PI ^ 2 * E.PSI * Cb.Value / (Nd.Value * (Lunbraced.Inches / Rt.Inches) ^ 2)
            If _result > Fyld.PSI / Nd.Value Then _result = Fyld.PSI / Nd.Value
            _eqnString = $"{Cltb}•({Html.Superscript("π", "2")}•{E}•{Cb})/({Nd}•({Lunbraced}/{Rt}){Html.Superscript("", "2")}) ≤ {Fyld}/{Nd} [{Cltb}= {Cltb.DisplayValueFormatted}] {Html.Subscript($"{Ref.Eqn}3-16")}"

            ' Same 3-17 form as the strong-axis case, written with explicit Value and Inches
            ' reads.
            Dim _r17Result = Cltb.Value * 0.66 * E.PSI * Cb.Value / (Nd.Value * ((Lunbraced.Inches * d.Inches) / (Bf.Inches * Tf.Inches)))

            If _r17Result > Fyld.PSI / Nd.Value Then _r17Result = Fyld.PSI / Nd.Value
            If _r17Result > _result Then
                _result = _r17Result
                _eqnString = $"{Cltb}•0.66•{E}•{Cb}/({Nd}•({Lunbraced}•{d}/({Bf}•{Tf}))) ≤ {Fyld}/{Nd} {Html.Subscript($"{Ref.Eqn}3-17")} Largest Value"
            End If
        End If
        Dim _Fb_Weak As New Units.Stress(Me, Html.Subscript("F", "bw"), $"Allow Weak Bend Stress: {_eqnString}") : _Fb_Weak.SetDefaultValue = Units.Stress.From.PSI(_result)
        Return _Fb_Weak
    End Function

#End Region

End Class

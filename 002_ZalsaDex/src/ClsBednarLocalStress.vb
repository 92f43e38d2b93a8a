' Computes the local shell stress that an attachment's loads cause in a cylinder, using line
' loads, and reports it as a pass/fail check. The constructor stores the geometry and allowable
' stress, takes the line moduli about the circumferential and cylinder axes from the line modulus
' object, and hands the load to SetLoad. SetLoad picks the force and moment components that matter
' by axis index. Each read-only property then builds a fresh unit value from the ones before it:
' unit loads f1–f3, stresses S1–S3, pressure terms, totals and finally the unity ratio.
' ParameterCol and Output read that chain for the report.
Imports System.Windows
Imports System.Windows.Media

<Serializable>
Partial Public Class ClsBednarLocalStress
    Implements IStressCheck
    Private Description As String
    Private LoadString As String 'The string describing which load is being evaluated
    Private CylinderAxis As Axes

    Private Property AttachmentAxis As Axes


    'Input Parameters
    Private Property R As Units.Length 'Radius
    Private Property T As Units.Length 'Thk

    Private Property Pr As Units.Stress 'Radial Pressure
    Private Property Sallow As Units.Stress 'Allowable Stress

    Private Property P As Units.Force
    Private Property Mt As Units.Moment
    Private Property Ml As Units.Moment


    ''' <summary>
    ''' The load on the attachment. P is its force along the attachment axis, Ml its moment about
    ''' the third (circumferential) axis and Mt its moment about the cylinder axis, all as
    ''' magnitudes.
    ''' </summary>
    Private _AttachLoads As ClsPtLoad
    ''' <summary>
    ''' The setter goes through SetLoad, so P, Ml and Mt are rebuilt whenever the load is replaced.
    ''' </summary>
    Private Property Load As ClsPtLoad Implements IStressCheck.Load
        Get
            Return _AttachLoads
        End Get
        Set(value As ClsPtLoad)
            SetLoad(value)
        End Set
    End Property

    Public Sub New(_Description As String, _LoadString As String, _Sallow As Units.Stress, _LineModulus As ClsLineModulus, _T As Units.Length, _R As Units.Length,
                   LoadNum As Integer, _Load As ClsPtLoad, _CylinderAxis As Axes, _AttachmentAxis As Axes, Optional _PrPsi As Double = 0)
        ' Zl, Zt and Ll are set once here from LineModulus, so the axes must be assigned before
        ' those lines run.
        Description = _Description : LoadString = _LoadString
        Sallow = _Sallow : LineModulus = _LineModulus : T = _T : R = _R
        CylinderAxis = _CylinderAxis : AttachmentAxis = _AttachmentAxis
        ' Pr defaults to 0 psi, which leaves the pressure terms out of the totals and the report.
        Pr = New Units.Stress(Me, Html.Subscript("P", "r"), "Radial Pressure", Nothing, PublicConst.Sign.Signed, "Pr") With {.SetDefaultValue = Units.Stress.From.PSI(_PrPsi)}
        ' Zl uses the modulus about the third axis, matching Ml, and Zt uses the modulus about the
        ' cylinder axis, matching Mt.
        Zl = LineModulusAbout(ThirdAxis())
        Zt = LineModulusAbout(CylinderAxis)
        Ll = LineModulus.LengthMod
        SetLoad(_Load)
    End Sub

    ''' <summary>
    ''' The axis that is neither the cylinder's nor the attachment's.
    ''' </summary>
    Private Function ThirdAxis() As Axes
        ' The load arrays in SetLoad are indexed by CInt of an axis, so the axes number 0 to 2 and
        ' sum to 3. For example, cylinder 0 and attachment 1 leave 3 - 0 - 1 = 2. The two axes
        ' must differ for the result to be a third axis.
        Return CType(3 - CInt(CylinderAxis) - CInt(AttachmentAxis), Axes)
    End Function

    Private Function LineModulusAbout(Axis As Axes) As Units.Area
        ' Any axis other than X or Y falls through to Zz.
        Select Case Axis
            Case Axes.X : Return LineModulus.Zx()
            Case Axes.Y : Return LineModulus.Zy()
            Case Else : Return LineModulus.Zz()
        End Select
    End Function

    Public Sub SetLoad(SetLoad As ClsPtLoad) Implements IStressCheck.SetLoad
        _AttachLoads = SetLoad
        ' With a Nothing load, P, Ml and Mt keep whatever values they already had.
        If SetLoad Is Nothing Then Return
        ' Components are taken in kips and kip-inches in X, Y, Z order, so CInt of an axis selects
        ' its entry.
        Dim Forces = {SetLoad.Fx.Kips.Value, SetLoad.Fy.Kips.Value, SetLoad.Fz.Kips.Value}
        Dim Moments = {SetLoad.Mx.KipInch.Value, SetLoad.My.KipInch.Value, SetLoad.Mz.KipInch.Value}
        ' Only the force along the attachment axis is used, and its sign is dropped. A load of Fy
        ' = -12 kips on attachment axis Y gives P = 12 kips.
        P = New Units.Force(Me, "P", "Radial Load", Nothing, PublicConst.Sign.Signed, "P") With {.SetDefaultValue = Units.Force.From.Kips(Math.Abs(Forces(CInt(AttachmentAxis))))}
        Ml = New Units.Moment(Me, Html.Subscript("M", "l"), "Longitudinal Moment", Nothing, PublicConst.Sign.Signed, "Ml") With {.SetDefaultValue = Units.Moment.From.KipInch(Math.Abs(Moments(CInt(ThirdAxis()))))}
        Mt = New Units.Moment(Me, Html.Subscript("M", "t"), "Circumferential Moment", Nothing, PublicConst.Sign.Signed, "Mt") With {.SetDefaultValue = Units.Moment.From.KipInch(Math.Abs(Moments(CInt(CylinderAxis))))}
    End Sub

    ''' <summary>
    ''' A check is computed output and is not edited.
    ''' </summary>
    Public Function Edit() As Boolean Implements IStressCheck.Edit
        Return False
    End Function


    'Calcualted Parameters
    Private Property Zl As Units.Area
    Private Property Zt As Units.Area
    Private Property Ll As Units.Length


    Private Property LineModulus As ClsLineModulus

    'Interim Parameters
    Private ReadOnly Property f1 As Units.UniformForce
        Get
            ' Divides kip-inches by square inches to give kips per inch. Zl of zero has no guard.
            Dim unit As New Units.UniformForce(Me, Html.Subscript("f", "1"), String.Format("Unit Load: {0}/{1}", Ml, Zl), Nothing, PublicConst.Sign.Signed, "f1") With {.SetDefaultValue = Units.UniformForce.From.KipPerInch(Ml.KipInch / Zl.SquareInches)}
            unit.SetDefaultKipPerInch_KNPerMillimeter = True
            Return unit
        End Get
    End Property
    Private ReadOnly Property f2 As Units.UniformForce
        Get
            Dim unit As New Units.UniformForce(Me, Html.Subscript("f", "2"), String.Format("Unit Load: {0}/{1}", Mt, Zt), Nothing, PublicConst.Sign.Signed, "f2") With {.SetDefaultValue = Units.UniformForce.From.KipPerInch(Mt.KipInch / Zt.SquareInches)}
            unit.SetDefaultKipPerInch_KNPerMillimeter = True
            Return unit
        End Get
    End Property
    Private ReadOnly Property f3 As Units.UniformForce
        Get
            ' P spread over the line length, e.g. 10 kips over Ll = 20 in gives 0.5 kip/in.
            Dim unit As New Units.UniformForce(Me, Html.Subscript("f", "3"), String.Format("Unit Load: {0}/{1}", P, Ll), Nothing, PublicConst.Sign.Signed, "f3") With {.SetDefaultValue = Units.UniformForce.From.KipPerInch(P.Kips / Ll.Inches)}
            unit.SetDefaultKipPerInch_KNPerMillimeter = True
            Return unit
        End Get
    End Property

    Private ReadOnly Property S1 As Units.Stress
        Get 'Eq 9.2 (Pg 107)
            ' With R = 30 in, T = 0.5 in and f1 = 2 kip/in, this gives 1.17·√15·2/0.25 ≈ 36.3 ksi.
            Dim Stress As New Units.Stress(Me, Html.Subscript("S", "1"), String.Format("1.17•({0}•{1}){2}•{3}/{4}", R, T, Extensions.SquareRoot(""), f1, T.Squared), Nothing, PublicConst.Sign.Signed, "S1") With {.SetDefaultValue = Units.Stress.From.KSI(1.17 * (R.Inches * T.Inches) ^ 0.5 * f1.KipPerInch / T.Inches ^ 2)}
            Stress.SetDefaultKsiMPa = True
            Return Stress
        End Get
    End Property
    Private ReadOnly Property S2 As Units.Stress
        Get 'Eq 9.3 (Pg 108)
            ' Same form as S1 with coefficient 1.75 and the circumferential unit load f2.
            Dim Stress As New Units.Stress(Me, Html.Subscript("S", "2"), String.Format("1.75•({0}•{1}){2}•{3}/{4}", R, T, Extensions.SquareRoot(""), f2, T.Squared), Nothing, PublicConst.Sign.Signed, "S2") With {.SetDefaultValue = Units.Stress.From.KSI(1.75 * (R.Inches * T.Inches) ^ 0.5 * f2.KipPerInch / T.Inches ^ 2)}
            Stress.SetDefaultKsiMPa = True
            Return Stress
        End Get
    End Property
    Private ReadOnly Property S3 As Units.Stress
        Get 'Eq 9.4 (Pg 108)
            Dim Stress As New Units.Stress(Me, Html.Subscript("S", "3"), String.Format("1.75•({0}•{1}){2}•{3}/{4}", R, T, Extensions.SquareRoot(""), f3, T.Squared), Nothing, PublicConst.Sign.Signed, "S3") With {.SetDefaultValue = Units.Stress.From.KSI(1.75 * (R.Inches * T.Inches) ^ 0.5 * f3.KipPerInch / T.Inches ^ 2)}
            Stress.SetDefaultKsiMPa = True
            Return Stress
        End Get
    End Property

    'Output
    Private ReadOnly Property Spl As Units.Stress
        Get 'Eq 9.1 (Pg 107)
            ' Half of Spt. With Pr = 100 psi, R = 30 in and T = 0.5 in, this gives 3000 psi.
            Dim Stress As New Units.Stress(Me, Html.Subscript("S", "pl"), String.Format("{0}•{1}/(2•{2})", Pr, R, T), Nothing, PublicConst.Sign.Signed, "Spl") With {.SetDefaultValue = Units.Stress.From.PSI(Pr.PSI * R.Inches / (2 * T.Inches))}
            Stress.SetDefaultKsiMPa = True
            Return Stress
        End Get
    End Property
    Private ReadOnly Property Spt As Units.Stress
        Get 'Eq 9.2 (Pg 107)
            ' Returns Nothing at zero pressure, so callers touch Spt only when Pr > 0.
            If Pr.IsZero Then Return Nothing
            Dim Stress As New Units.Stress(Me, Html.Subscript("S", "pt"), String.Format("{0}•{1}/{2}", Pr, R, T), Nothing, PublicConst.Sign.Signed, "Spt") With {.SetDefaultValue = Units.Stress.From.PSI(Pr.PSI * R.Inches / T.Inches)}
            Stress.SetDefaultKsiMPa = True
            Return Stress
        End Get
    End Property
    Private ReadOnly Property Stot1 As Units.Stress
        Get 'Eq 9.5 (Pg 108)
            ' Without positive pressure, Stot1 is itself the final total that Stot returns, so it
            ' is labelled "tot".
            Dim PrText = If(Pr > 0, "tot1", "tot")
            ' Spl is always added to the value but shown in the formula only for positive Pr. At
            ' zero Pr it contributes nothing.
            Dim Stress As New Units.Stress(Me, Html.Subscript("S", PrText), String.Format("{0}+{1}{2}", S1, S3, If(Pr > 0, String.Format("+{0}", Spl), "")), Nothing, PublicConst.Sign.Signed, "Stot1") With {.SetDefaultValue = Units.Stress.From.KSI(S1.KSI + S3.KSI + Spl.KSI)}
            Stress.SetDefaultKsiMPa = True
            Return Stress
        End Get
    End Property
    Private ReadOnly Property Stot2 As Units.Stress
        Get 'Eq 9.6 (Pg 108)
            ' Reads Spt, so this total is only valid when Pr is non-zero. Stot and ParameterCol
            ' read it only when Pr > 0.
            Dim Stress As New Units.Stress(Me, Html.Subscript("S", "tot2"), String.Format("{0}+{1}+{2}", S2, S3, Spt), Nothing, PublicConst.Sign.Signed, "Stot2") With {.SetDefaultValue = Units.Stress.From.KSI(S2.KSI + S3.KSI + Spt.KSI)}
            Stress.SetDefaultKsiMPa = True
            Return Stress
        End Get
    End Property

    Public ReadOnly Property Stot As Units.Stress
        Get 'Take Max -Eq 9.7 (Pg 108)
            ' A zero or negative Pr skips Stot2 and returns Stot1 as it stands.
            If Pr > 0 Then
                Dim Stress As New Units.Stress(Me, Html.Subscript("S", "tot"), String.Format("Maximum Stress: Max({0}, {1})", Stot1, Stot2), Nothing, PublicConst.Sign.Signed, "Stot") With {.SetDefaultValue = Units.Stress.From.KSI(Math.Max(Stot1.KSI, Stot2.KSI))}
                Stress.SetDefaultKsiMPa = True
                Return Stress
            Else
                Return Stot1
            End If
        End Get
    End Property
    Public ReadOnly Property UnityRatio As Units.Unity Implements IStressCheck.UnityRatio
        Get
            ' Rounded to three places. Stot of 18 ksi against Sallow of 20 ksi gives 0.900.
            Return New Units.Unity(Me, Html.Subscript("UR", "local"), String.Format("Unity Ratio: {0}/{1}", Stot, Sallow), Nothing, PublicConst.Sign.Signed, "UnityRatio") With {.SetDefaultValue = Units.Unity.From.Places3(Stot.KSI / Sallow.KSI)}
        End Get
    End Property


    Public ReadOnly Property Title As String Implements IStressCheck.Title
        Get
            Return String.Format("{0} ({1})", Description, LoadString)
        End Get
    End Property
    Public ReadOnly Property TOC As String Implements IStressCheck.TOC
        Get
            Return String.Format("{0} {1}", LoadString, Description)
        End Get
    End Property

    'Parameters
    Public Function ParameterCol() As Entries Implements IStressCheck.ParameterCol
        ' The order of this list sets the order of rows in the report.
        Dim params = New Entries From {R, T, P, Ll, Mt, Zt, Ml, Zl, f1, S1, f2, S2, f3, S3}
        ParameterCol = params
        ' The pressure rows are added only for positive Pr, since Spt would be Nothing at zero.
        If Pr > 0 Then ParameterCol.AddRange({Spl, Spt, Stot1, Stot2})
        ParameterCol.AddRange({Stot, Sallow})
        ' The unity ratio goes in the right-hand column, apart from the inputs and stresses.
        ParameterCol.AddToRightColumn(UnityRatio)
    End Function

    'Output
    Public Overridable Function Output(TOCLevel As Integer) As ClsOutput_Collection Implements IStressCheck.Output
        Dim retStr As New ClsOutput_Collection
        ' The header carries Result, so the unity ratio is computed while the header is built.
        retStr.AddHdr(TOCLevel, TOC, Title, "", Result, System.Windows.HorizontalAlignment.Left, Nothing, 12, General.HTMLFontStyle.Bold)
        retStr.AddLine("Local Stress using Line Loads per 'Pressure Vessel Design Handbook' by Bednar", Colors.Goldenrod, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
        retStr.AddEntries2Col(ParameterCol)
        retStr.AddBlank()
        Return retStr.With
    End Function
    Public Function Result() As String Implements IStressCheck.Result
        ' A ratio of exactly 1 passes.
        Return If(UnityRatio.Value <= 1, "PASS", "FAIL")
    End Function

End Class

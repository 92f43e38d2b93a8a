Imports System.Globalization

Namespace NameSpaceWRC

''' <summary>
''' One WRC 537 figure: a family of curves Value(Beta), one per Gamma, read from the Fig_* resource
''' (DataSet XML rows Gamma, Beta, Value). Values are interpolated log-log in Beta along each curve
''' and log-log in Gamma between the two neighbouring curves.
''' </summary>
<Serializable> Public Class ClsWRC537Figure

    Public ReadOnly Name As String
    Private ReadOnly Curves As New SortedDictionary(Of Double, SortedDictionary(Of Double, Double))
    ''' <summary>The Beta range of each Gamma curve, as given by the data.</summary>
    Public ReadOnly Limits As New ClsWRCFigLimits_Collection

    Public Sub New(_Name As String, Xml As String)
        Name = _Name
        Dim ds As New DataSet
        ds.ReadXml(New IO.StringReader(Xml))
        For Each row As DataRow In ds.Tables(0).Rows
            Dim g = Double.Parse(CStr(row("Gamma")), CultureInfo.InvariantCulture)
            Dim b = Double.Parse(CStr(row("Beta")), CultureInfo.InvariantCulture)
            If Not Curves.ContainsKey(g) Then Curves.Add(g, New SortedDictionary(Of Double, Double))
            Curves(g)(b) = Double.Parse(CStr(row("Value")), CultureInfo.InvariantCulture)
        Next
        For Each g In Curves.Keys
            Limits.Add(g, Curves(g).Keys.First, Curves(g).Keys.Last)
        Next
    End Sub

    Public ReadOnly Property Gamma_Lwr As Double
        Get
            Return Curves.Keys.First
        End Get
    End Property

    Public ReadOnly Property Gamma_Upr As Double
        Get
            Return Curves.Keys.Last
        End Get
    End Property

    ''' <summary>
    ''' Gamma is held to the figure's range, and Beta to each curve's range.
    ''' </summary>
    Public Function Value(Gamma As Double, Beta As Double) As Double
        Dim gammas = Curves.Keys.ToList
        Gamma = Math.Min(Math.Max(Gamma, gammas.First), gammas.Last)
        Dim i = 0
        Do While i < gammas.Count - 2 AndAlso Gamma > gammas(i + 1)
            i += 1
        Loop
        If gammas.Count = 1 Then Return CurveValue(Curves(gammas(0)), Beta)
        Dim v1 = CurveValue(Curves(gammas(i)), Beta)
        Dim v2 = CurveValue(Curves(gammas(i + 1)), Beta)
        Return Interpolate(gammas(i), gammas(i + 1), v1, v2, Gamma)
    End Function

    Private Shared Function CurveValue(Curve As SortedDictionary(Of Double, Double), Beta As Double) As Double
        Dim betas = Curve.Keys.ToList
        Beta = Math.Min(Math.Max(Beta, betas.First), betas.Last)
        If betas.Count = 1 Then Return Curve(betas(0))
        Dim i = 0
        Do While i < betas.Count - 2 AndAlso Beta > betas(i + 1)
            i += 1
        Loop
        Return Interpolate(betas(i), betas(i + 1), Curve(betas(i)), Curve(betas(i + 1)), Beta)
    End Function

    ''' <summary>
    ''' Log-log between two points; linear where a value is not positive.
    ''' </summary>
    Private Shared Function Interpolate(x1 As Double, x2 As Double, y1 As Double, y2 As Double, x As Double) As Double
        If x2 = x1 Then Return y1
        If x1 > 0 AndAlso x > 0 AndAlso y1 > 0 AndAlso y2 > 0 Then
            Dim f = Math.Log(x / x1) / Math.Log(x2 / x1)
            Return Math.Exp(Math.Log(y1) + f * (Math.Log(y2) - Math.Log(y1)))
        End If
        Return y1 + (x - x1) / (x2 - x1) * (y2 - y1)
    End Function

End Class

''' <summary>
''' The sixteen figures, read once from the resources.
''' </summary>
Public Module WRC537Figures

    Private ReadOnly _Figures As New Dictionary(Of String, ClsWRC537Figure)

    Public Function GetFigure(Name As String) As ClsWRC537Figure
        SyncLock _Figures
            If Not _Figures.ContainsKey(Name) Then _Figures.Add(Name, New ClsWRC537Figure(Name, FigureXml(Name)))
            Return _Figures(Name)
        End SyncLock
    End Function

    Private Function FigureXml(Name As String) As String
        Select Case Name
            Case Fig_1A : Return My.Resources.Fig_1A_Original
            Case Fig_1B_1 : Return My.Resources.Fig_1B_1_Extrapolated
            Case Fig_1B : Return My.Resources.Fig_1B_Extrapolated
            Case Fig_1C_1 : Return My.Resources.Fig_1C_1_Extrapolated
            Case Fig_1C : Return My.Resources.Fig_1C_Extrapolated
            Case Fig_2A : Return My.Resources.Fig_2A_Extrapolated
            Case Fig_2B_1 : Return My.Resources.Fig_2B_1_Extrapolated
            Case Fig_2B : Return My.Resources.Fig_2B_Extrapolated
            Case Fig_2C_1 : Return My.Resources.Fig_2C_1_Extrapolated
            Case Fig_2C : Return My.Resources.Fig_2C_Extrapolated
            Case Fig_3A : Return My.Resources.Fig_3A_Extrapolated
            Case Fig_3B : Return My.Resources.Fig_3B_Original
            Case Fig_3C : Return My.Resources.Fig_3C_Original
            Case Fig_4A : Return My.Resources.Fig_4A_Original
            Case Fig_4B : Return My.Resources.Fig_4B_Extrapolated
            Case Fig_4C : Return My.Resources.Fig_4C_Extrapolated
            Case Else : Throw New ArgumentException($"Unknown WRC 537 figure {Name}")
        End Select
    End Function

End Module

''' <summary>
''' Local stresses in a cylindrical shell at a round (nozzle, pipe) or rectangular (lug) attachment
''' per WRC 537 (WRC 107 method): radial load P, circumferential moment Mc and longitudinal moment ML
''' from the figures, plus the shear stresses from Vc, VL and the torsion Mt, at the points Au…Dl.
''' With a repad, the shell is checked at the attachment edge with the combined thickness and at
''' the repad edge with the shell alone. Stresses are summed in ksi.
''' </summary>
<Serializable> Public Class ClsWRC537

    Private TOCLevel As Integer
    Private ReadOnly AttachType As String
    Private ReadOnly Load As ClsPtLoad
    Private ReadOnly CylinderAxis As Axes = Axes.X
    Private ReadOnly AttachAxis As Axes = Axes.Y
    Private ReadOnly Round As Boolean
    Private ReadOnly Dcyl As Units.Length   ' Outside diameter of the cylinder
    Private ReadOnly Tcyl As Units.Length
    Private ReadOnly Datt As Units.Length   ' Round: outside diameter of the attachment
    Private ReadOnly Wcirc As Units.Length  ' Rectangular: full width around the circumference
    Private ReadOnly Wlong As Units.Length  ' Rectangular: full length along the cylinder
    Private ReadOnly StressAllow As Units.Stress
    Private ReadOnly IsRepad As Boolean
    Private ReadOnly Rt As Units.Length     ' Repad thickness
    Private ReadOnly Rw As Units.Length     ' Round: radial width of the repad; rectangular: repad width around the circumference
    Private ReadOnly Rl As Units.Length     ' Rectangular: repad length along the cylinder
    Private ReadOnly StressAttach As ClsWRC_Stress_Collection
    Private ReadOnly StressRepad As ClsWRC_Stress_Collection
    Private ReadOnly Notes As New List(Of String)

    ''' <summary>Round attachment ("Nozzle", "Pipe").</summary>
    Public Sub New(_TOCLevel As Integer, _AttachType As String, _Load As ClsPtLoad, _CylinderAxis As Axes, _AttachAxis As Axes, _Dcyl As Units.Length, _Tcyl As Units.Length,
                   _Datt As Units.Length, _Tatt As Units.Length, _StressAllow As Units.Stress, Optional WorstCase As ClsWorstCase_Collection = Nothing,
                   Optional _IsRepad As Boolean = False, Optional _Rt As Units.Length = Nothing, Optional _Rw As Units.Length = Nothing)
        TOCLevel = _TOCLevel : AttachType = _AttachType : Load = _Load
        CylinderAxis = _CylinderAxis : AttachAxis = _AttachAxis
        Round = True
        Dcyl = _Dcyl : Tcyl = _Tcyl : Datt = _Datt : StressAllow = _StressAllow
        IsRepad = _IsRepad AndAlso _Rt IsNot Nothing AndAlso _Rw IsNot Nothing
        Rt = _Rt : Rw = _Rw
        StressAttach = Calc(AttachType, Rmean(True), Teff(True), Datt.Inches / 2, 0, 0)
        If IsRepad Then StressRepad = Calc("Repad", Rmean(False), Tcyl.Inches, Datt.Inches / 2 + Rw.Inches, 0, 0)
        AddWorstCase(WorstCase)
    End Sub

    ''' <summary>Rectangular attachment ("Lug").</summary>
    Public Sub New(_TOCLevel As Integer, _AttachType As String, _Load As ClsPtLoad, _Dcyl As Units.Length, _Tcyl As Units.Length,
                   _Wcirc As Units.Length, _Wlong As Units.Length, _StressAllow As Units.Stress, Optional WorstCase As ClsWorstCase_Collection = Nothing,
                   Optional _IsRepad As Boolean = False, Optional _Rt As Units.Length = Nothing, Optional _Rw As Units.Length = Nothing, Optional _Rl As Units.Length = Nothing)
        TOCLevel = _TOCLevel : AttachType = _AttachType : Load = _Load
        Round = False
        Dcyl = _Dcyl : Tcyl = _Tcyl : Wcirc = _Wcirc : Wlong = _Wlong : StressAllow = _StressAllow
        IsRepad = _IsRepad AndAlso _Rt IsNot Nothing AndAlso _Rw IsNot Nothing AndAlso _Rl IsNot Nothing
        Rt = _Rt : Rw = _Rw : Rl = _Rl
        StressAttach = Calc(AttachType, Rmean(True), Teff(True), 0, Wcirc.Inches / 2, Wlong.Inches / 2)
        If IsRepad Then StressRepad = Calc("Repad", Rmean(False), Tcyl.Inches, 0, Rw.Inches / 2, Rl.Inches / 2)
        AddWorstCase(WorstCase)
    End Sub

    ''' <summary>
    ''' Shell thickness at the attachment edge: with a repad, √(T² + Rt²), as ClsNozzle reports it.
    ''' </summary>
    Private Function Teff(AtAttachment As Boolean) As Double
        If AtAttachment AndAlso IsRepad Then Return (Tcyl.Inches ^ 2 + Rt.Inches ^ 2) ^ 0.5
        Return Tcyl.Inches
    End Function

    ''' <summary>
    ''' Mean radius of the shell (with the repad at the attachment edge): [(D+2Rt)+(D-2T)]/4.
    ''' </summary>
    Private Function Rmean(AtAttachment As Boolean) As Double
        If AtAttachment AndAlso IsRepad Then Return 0.5 * (Dcyl.Inches + Rt.Inches - Tcyl.Inches)
        Return (Dcyl.Inches - Tcyl.Inches) / 2
    End Function

    Private Function ThirdAxis() As Axes
        Return CType(3 - CInt(CylinderAxis) - CInt(AttachAxis), Axes)
    End Function

    Private Function ForceKips(Axis As Axes) As Double
        Select Case Axis
            Case Axes.X : Return Load.Fx.Kips
            Case Axes.Y : Return Load.Fy.Kips
            Case Else : Return Load.Fz.Kips
        End Select
    End Function

    Private Function MomentKipIn(Axis As Axes) As Double
        Select Case Axis
            Case Axes.X : Return Load.Mx.KipInch
            Case Axes.Y : Return Load.My.KipInch
            Case Else : Return Load.Mz.KipInch
        End Select
    End Function

    ' Loads in WRC terms: P is positive pushing into the shell, so a pull along the attachment
    ' axis (away from the shell) is a negative P. Mc turns about the cylinder axis, ML about the
    ' third axis and Mt about the attachment axis; Vc acts around the circumference, VL along the
    ' cylinder.
    Private ReadOnly Property P As Double
        Get
            Return -ForceKips(AttachAxis)
        End Get
    End Property
    Private ReadOnly Property VL As Double
        Get
            Return ForceKips(CylinderAxis)
        End Get
    End Property
    Private ReadOnly Property Vc As Double
        Get
            Return ForceKips(ThirdAxis)
        End Get
    End Property
    Private ReadOnly Property Mc As Double
        Get
            Return MomentKipIn(CylinderAxis)
        End Get
    End Property
    Private ReadOnly Property ML As Double
        Get
            Return MomentKipIn(ThirdAxis)
        End Get
    End Property
    Private ReadOnly Property Mt As Double
        Get
            Return MomentKipIn(AttachAxis)
        End Get
    End Property

    ''' <summary>
    ''' Beta of a rectangular attachment under radial load, per component (WRC 107 §3.6.2):
    ''' [1 - 1/3(β1/β2 - 1)(1 - K1)]√(β1β2) for β1/β2 ≥ 1, [1 - 4/3(1 - β1/β2)(1 - K2)]√(β1β2) below.
    ''' </summary>
    Private Shared Function BetaRadial(Beta1 As Double, Beta2 As Double, K1 As Double, K2 As Double) As Double
        Dim ratio = Beta1 / Beta2
        If ratio >= 1 Then Return (1 - (ratio - 1) * (1 - K1) / 3) * (Beta1 * Beta2) ^ 0.5
        Return (1 - 4 / 3 * (1 - ratio) * (1 - K2)) * (Beta1 * Beta2) ^ 0.5
    End Function

    ''' <summary>
    ''' Stresses (ksi) at the eight points for one shell section. r0 is the outside radius of a
    ''' round attachment; c1 and c2 the half width around the circumference and half length along
    ''' the cylinder of a rectangular one.
    ''' </summary>
    Private Function Calc(Description As String, Rm As Double, T As Double, r0 As Double, c1 As Double, c2 As Double) As ClsWRC_Stress_Collection
        Dim Col As New ClsWRC_Stress_Collection($"{Description} (Load {Load.Num})", TOCLevel, StressAllow)
        Dim Gamma = Rm / T
        Dim bNp, bNx, bMp, bMx, bMc, bMl As Double
        If Round Then
            ' A round attachment is taken as the square of equal area: β = 0.875•r0/Rm.
            bNp = 0.875 * r0 / Rm : bNx = bNp : bMp = bNp : bMx = bNp : bMc = bNp : bMl = bNp
        Else
            Dim b1 = c1 / Rm, b2 = c2 / Rm
            bNp = BetaRadial(b1, b2, 0.91, 1.48)
            bNx = BetaRadial(b1, b2, 1.68, 1.2)
            bMp = BetaRadial(b1, b2, 1.76, 0.88)
            bMx = BetaRadial(b1, b2, 1.2, 1.25)
            bMc = (b1 ^ 2 * b2) ^ (1 / 3)
            bMl = (b1 * b2 ^ 2) ^ (1 / 3)
        End If

        Dim AddFig = Sub(StressType As StressTypes, LoadType As LoadTypes, Group As LocationGroups, Component As Components, Fig As String, Beta As Double, Factor As Double)
                         Dim Y = FigValue(Fig, Gamma, Beta, Description)
                         Col.AddAllLocs(StressType, LoadType, Group, Component, Fig, Beta, Y, Y * Factor)
                     End Sub

        ' Normal stresses; P, Mc and ML must be the first three loadings (StressMax relies on it).
        Dim fPm = P / (Rm * T), fPb = 6 * P / T ^ 2
        AddFig(StressTypes.Circumferential, LoadTypes.P, LocationGroups.AB, Components.Np, Fig_4C, bNp, fPm)
        AddFig(StressTypes.Circumferential, LoadTypes.P, LocationGroups.CD, Components.Np, Fig_3C, bNp, fPm)
        AddFig(StressTypes.Circumferential, LoadTypes.P, LocationGroups.AB, Components.Mp, Fig_2C_1, bMp, fPb)
        AddFig(StressTypes.Circumferential, LoadTypes.P, LocationGroups.CD, Components.Mp, Fig_1C, bMp, fPb)
        AddFig(StressTypes.Longitudinal, LoadTypes.P, LocationGroups.AB, Components.Nx, Fig_3C, bNx, fPm)
        AddFig(StressTypes.Longitudinal, LoadTypes.P, LocationGroups.CD, Components.Nx, Fig_4C, bNx, fPm)
        AddFig(StressTypes.Longitudinal, LoadTypes.P, LocationGroups.AB, Components.Mx, Fig_1C_1, bMx, fPb)
        AddFig(StressTypes.Longitudinal, LoadTypes.P, LocationGroups.CD, Components.Mx, Fig_2C, bMx, fPb)

        AddFig(StressTypes.Circumferential, LoadTypes.Mc, LocationGroups.CD, Components.Np, Fig_3A, bMc, Mc / (Rm ^ 2 * bMc * T))
        AddFig(StressTypes.Circumferential, LoadTypes.Mc, LocationGroups.CD, Components.Mp, Fig_1A, bMc, 6 * Mc / (Rm * bMc * T ^ 2))
        AddFig(StressTypes.Longitudinal, LoadTypes.Mc, LocationGroups.CD, Components.Nx, Fig_4A, bMc, Mc / (Rm ^ 2 * bMc * T))
        AddFig(StressTypes.Longitudinal, LoadTypes.Mc, LocationGroups.CD, Components.Mx, Fig_2A, bMc, 6 * Mc / (Rm * bMc * T ^ 2))

        AddFig(StressTypes.Circumferential, LoadTypes.Ml, LocationGroups.AB, Components.Np, Fig_3B, bMl, ML / (Rm ^ 2 * bMl * T))
        AddFig(StressTypes.Circumferential, LoadTypes.Ml, LocationGroups.AB, Components.Mp, Fig_1B_1, bMl, 6 * ML / (Rm * bMl * T ^ 2))
        AddFig(StressTypes.Longitudinal, LoadTypes.Ml, LocationGroups.AB, Components.Nx, Fig_4B, bMl, ML / (Rm ^ 2 * bMl * T))
        AddFig(StressTypes.Longitudinal, LoadTypes.Ml, LocationGroups.AB, Components.Mx, Fig_2B_1, bMl, 6 * ML / (Rm * bMl * T ^ 2))

        ' Shear stresses: Vc is carried at A and B, VL at C and D, Mt all round.
        If Round Then
            Col.AddAllLocs(StressTypes.Shear, LoadTypes.Vc, LocationGroups.AB, Components.Txp, "", 0, 0, Vc / (Math.PI * r0 * T))
            Col.AddAllLocs(StressTypes.Shear, LoadTypes.Vl, LocationGroups.CD, Components.Txp, "", 0, 0, VL / (Math.PI * r0 * T))
            Col.AddAllLocs(StressTypes.Shear, LoadTypes.Mt, LocationGroups.All, Components.Txp, "", 0, 0, Mt / (2 * Math.PI * r0 ^ 2 * T))
        Else
            Col.AddAllLocs(StressTypes.Shear, LoadTypes.Vc, LocationGroups.AB, Components.Txp, "", 0, 0, Vc / (4 * c1 * T))
            Col.AddAllLocs(StressTypes.Shear, LoadTypes.Vl, LocationGroups.CD, Components.Txp, "", 0, 0, VL / (4 * c2 * T))
            Col.AddAllLocs(StressTypes.Shear, LoadTypes.Mt, LocationGroups.All, Components.Txp, "", 0, 0, Mt / (8 * c1 * c2 * T))
        End If
        Return Col
    End Function

    ''' <summary>
    ''' Reads a figure; a Gamma or Beta outside the figure's limits is held to the limit and noted.
    ''' </summary>
    Private Function FigValue(Fig As String, Gamma As Double, Beta As Double, Description As String) As Double
        Dim F = WRC537Figures.GetFigure(Fig)
        If Gamma < F.Gamma_Lwr OrElse Gamma > F.Gamma_Upr Then
            AddNote($"{Description}: Gamma of {Format(Gamma, "0.00")} is outside the range {F.Gamma_Lwr}-{F.Gamma_Upr} of Figure {Fig}; the nearest curve is used")
        End If
        Dim msg = F.Limits.Check_Limits(Fig, Gamma, Beta)
        If msg IsNot Nothing Then AddNote($"{Description}: {msg}; the limit is used")
        Return F.Value(Gamma, Beta)
    End Function

    Private Sub AddNote(Text As String)
        If Not Notes.Contains(Text) Then Notes.Add(Text)
    End Sub

    Private Sub AddWorstCase(WorstCase As ClsWorstCase_Collection)
        If WorstCase Is Nothing Then Return
        WorstCase.AddMaxStress($"Local Stress at {AttachType} (WRC 537)", StressMaxAttach.KSI, StressAllow.KSI, PublicUnits.Unit.Stress.Ksi_Mpa.Places2, Load.Num)
        If IsRepad Then WorstCase.AddMaxStress("Local Stress at Repad (WRC 537)", StressMaxRepad.KSI, StressAllow.KSI, PublicUnits.Unit.Stress.Ksi_Mpa.Places2, Load.Num)
    End Sub

    Public ReadOnly Property StressMaxAttach As Units.Stress
        Get
            Return StressAttach.StressMax
        End Get
    End Property

    ''' <summary>Nothing without a repad.</summary>
    Public ReadOnly Property StressMaxRepad As Units.Stress
        Get
            Return StressRepad?.StressMax
        End Get
    End Property

    ''' <summary>The larger of the attachment and repad ratios.</summary>
    Public ReadOnly Property UnityRatio As Units.Unity
        Get
            Dim UR = StressAttach.UnityRatio
            If IsRepad Then
                Dim URRepad = StressRepad.UnityRatio
                If URRepad.Value > UR.Value Then Return URRepad
            End If
            Return UR
        End Get
    End Property

    Public Function Result() As String
        Return If(UnityRatio.Value > 1, "FAIL", "PASS")
    End Function

    Public Function Output(_TOCLevel As Integer, TOC As String, Title As String) As ClsOutput_Collection
        TOCLevel = _TOCLevel
        Dim o As New ClsOutput_Collection
        o.AddHdr(TOCLevel, TOC, Title, "Local Stress per WRC 537", Result)
        Dim Rm = Rmean(True), T = Teff(True)
        o.Add("D", "Outside Diameter of Cylinder", Dcyl.Inches, PublicUnits.Unit.Length.In_mm)
        o.Add("T", "Thickness of Cylinder", Tcyl.Inches, PublicUnits.Unit.Length.In_mm)
        If IsRepad Then o.Add(Html.Subscript("T", "r"), "Thickness of Repad", Rt.Inches, PublicUnits.Unit.Length.In_mm)
        o.Add(Html.Subscript("R", "m"), "Mean Radius at Attachment", Rm, PublicUnits.Unit.Length.In_mm)
        o.Add("γ", "Rm/T at Attachment", Rm / T, PublicUnits.Unit.None.Places2)
        If Round Then
            o.Add(Html.Subscript("r", "o"), "Outside Radius of Attachment", Datt.Inches / 2, PublicUnits.Unit.Length.In_mm)
            o.Add("β", "0.875•ro/Rm", 0.875 * Datt.Inches / 2 / Rm, PublicUnits.Unit.None.Places4)
        Else
            o.Add(Html.Subscript("c", "1"), "Half Width of Attachment around Circumference", Wcirc.Inches / 2, PublicUnits.Unit.Length.In_mm)
            o.Add(Html.Subscript("c", "2"), "Half Length of Attachment along Cylinder", Wlong.Inches / 2, PublicUnits.Unit.Length.In_mm)
        End If
        o.Add("P", "Radial Load (+ into the shell)", P, PublicUnits.Unit.Force.Kip_KN)
        o.Add(Html.Subscript("V", "c"), "Circumferential Shear", Vc, PublicUnits.Unit.Force.Kip_KN)
        o.Add(Html.Subscript("V", "l"), "Longitudinal Shear", VL, PublicUnits.Unit.Force.Kip_KN)
        o.Add(Html.Subscript("M", "c"), "Circumferential Moment", Mc / 12, PublicUnits.Unit.Moment.Kft_KNm)
        o.Add(Html.Subscript("M", "l"), "Longitudinal Moment", ML / 12, PublicUnits.Unit.Moment.Kft_KNm)
        o.Add(Html.Subscript("M", "t"), "Torsional Moment", Mt / 12, PublicUnits.Unit.Moment.Kft_KNm)
        For Each n In Notes
            o.AddLine(n)
        Next
        o.AddBlank()
        o.Add(StressAttach.Output(TOCLevel + 1))
        If IsRepad Then o.Add(StressRepad.Output(TOCLevel + 1))
        Return o
    End Function

End Class

End Namespace

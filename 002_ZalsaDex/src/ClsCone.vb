' Checks a conical transition in a riser for local stress at its small end, across the cone body
' and at its large end. SetAll stores the geometry. Cone_Analysis then finds the containing
' ClsRiser and reads material and thickness from the riser elements at the two end elevations. It
' combines these with the end forces passed in and runs three stress checks per column, followed
' by stiffening-ring area and inertia checks. It writes a formatted report with a summary table
' and reports the governing unity ratio through the ByRef MaxRatio and the returned OutputResult.
Imports System.Windows.Media

''' <summary>
''' Geometry for one cone; elevations and diameters are in feet and may describe a cone that widens
''' or narrows downward, which Cone_Analysis sorts out by comparing the diameters.
''' </summary>
<Serializable>
Public Class ClsCone
    Inherits UniversalParent


#Region "Constructors"

    ''' <summary>
    ''' Parameterless constructor; numeric properties start at 0 and Dia_Type at Nothing until
    ''' SetAll or the setters run.
    ''' </summary>
    Sub New()
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' Elevations in feet; Cone_Analysis takes the height as (Elev_Top - Elev_Bot) * 12, so
    ''' Elev_Top must sit above Elev_Bot for a positive height and cone angle.
    ''' </summary>
    Public Property Elev_Top As Double
    Public Property Elev_Bot As Double
    ''' <summary>
    ''' Diameters in feet; whichever is smaller becomes the small end in Cone_Analysis, and equal
    ''' diameters take the flipped branch.
    ''' </summary>
    Public Property Dia_Top As Double
    Public Property Dia_Bot As Double
    ''' <summary>
    ''' Private, so it can only be set through SetAll.
    ''' </summary>
    Private Property Dia_Type As String
    Public Property Thk As Double
    Public Property Stiff_Top As Double
    Public Property Stiff_Bot As Double

#End Region


#Region "Methods"

    ''' <summary>
    ''' Assigns every property in one call; nothing is validated, so inverted elevations or zero
    ''' diameters reach Cone_Analysis unchanged.
    ''' </summary>
    Public Sub SetAll(ByVal _Elev_Top As Double, ByVal _Elev_Bot As Double, ByVal _Dia_Top As Double, ByVal _Dia_Bot As Double, ByVal _Dia_Type As String, ByVal _Thk As Double, ByVal _Stiff_Top As Double, ByVal _Stiff_Bot As Double)
        Elev_Top = _Elev_Top
        Elev_Bot = _Elev_Bot
        Dia_Top = _Dia_Top
        Dia_Bot = _Dia_Bot
        Dia_Type = _Dia_Type
        Thk = _Thk
        Stiff_Top = _Stiff_Top
        Stiff_Bot = _Stiff_Bot
    End Sub

    ''' <summary>
    ''' Runs the cone checks for one set of end loads. It orders the ends small to large, gathers
    ''' element material and thickness, and builds section properties and stresses. It then applies
    ''' three checks per column, decides whether rings are needed and adequate, and writes the
    ''' report and table. ASD selects the ASD factors, otherwise LRFD factors apply. MaxRatio is
    ''' overwritten on every path that reaches the end, but left untouched when the early Return
    ''' Nothing fires.
    ''' </summary>
    Public Function Cone_Analysis(ByVal TOCLevel As Int32, ByVal FEA As ClsRisFEA, ByVal ASD As Boolean, ByVal Loads_Top As ClsMembEndForce, ByVal Loads_Bot As ClsMembEndForce, ByRef MaxRatio As Double) As OutputResult

        Dim DiaAdd_Small As Single
        Dim DiaAdd_Large As Single
        Dim OverallRatio As Single
        Dim RingRatio_Small As Double
        Dim RingRatio_Large As Double

        Dim OUTPUT As New ClsOutput_Collection
        ' Hot material values and corroded thicknesses are chosen by the FEA configuration, not by
        ' the cone itself.
        Dim IsHot As Boolean = FEA.Config.IsHot
        Dim IsCorroded As Boolean = FEA.Config.Corroded

        ' The cone must be nested beneath a ClsRiser; that riser supplies both the stiffening
        ' rings and the elements whose material and thickness drive every stress below.
        Dim Riser As ClsRiser = Parents.FindParent(Of ClsRiser)(Me)
        Dim SR As RiserStiffeningRingCol = Riser.RiserStiffRings
        Dim RE As ClsRisElem_Collection = Riser.RisElems

        Dim Dia1 As Single
        Dim Dia2 As Single
        Dim Result As String = "PASS"

        Dim ElemTop As ClsRisElem
        Dim ElemBot As ClsRisElem
        Dim ElemMid As ClsRisElem  'Riser element at Elev_Top.
        Dim SmallRing As RiserStiffeningRing
        Dim LargeRing As RiserStiffeningRing
        Dim Flipped As Boolean
        Dim SmallLoads As ClsMembEndForce
        Dim LargeLoads As ClsMembEndForce

        'We always want the small end first and the large end last.
        If Dia_Top < Dia_Bot Then
            Dia1 = Dia_Top
            Dia2 = Dia_Bot
            ' In this branch ElemTop is the small-end element, ElemBot the large-end element and
            ' ElemMid the cone body; FindElem_ElBot and FindElem are separate lookups, so the
            ' small-end one can come back Nothing.
            ElemTop = RE.FindElem_ElBot(Elev_Top)
            ElemBot = RE.FindElem(Elev_Bot)
            ElemMid = RE.FindElem(Elev_Top)
            If ElemTop Is Nothing Then 'Yes, this does occur at times, mismatched elevations assume a not warped cone.
                ' Fallback: the cone element stands in for the small end, and its OD is
                ' overwritten with the small diameter in feet, so later reads of that element's OD
                ' see Dia1.
                ElemTop = ElemMid
                ElemTop.OD = Dia1
            End If
            Flipped = False
            SmallLoads = Loads_Top
            LargeLoads = Loads_Bot
            ' A Nothing ring means no ring at that end, which later turns a required-ring case
            ' into a failure.
            SmallRing = SR.Does_Stiff_Ring_Exist(Elev_Top, 0.5, 0.25)
            LargeRing = SR.Does_Stiff_Ring_Exist(Elev_Bot, 0.25, 0.5)
        Else
            Dia1 = Dia_Bot
            Dia2 = Dia_Top
            ElemTop = RE.FindElem(Elev_Bot)
            ' When the base elevation is within 0.0001 of zero, the last riser element serves as
            ' the large end.
            ElemBot = If(IsZero(Elev_Bot, 0.0001), RE.Last, RE.FindElem_ElBot(Elev_Top))
            ElemMid = RE.FindElem(Elev_Top)
            Flipped = True
            SmallLoads = Loads_Bot
            LargeLoads = Loads_Top
            ' The two numeric arguments stay tied to the elevation, (0.5, 0.25) at Elev_Top and
            ' (0.25, 0.5) at Elev_Bot, in both branches.
            SmallRing = SR.Does_Stiff_Ring_Exist(Elev_Bot, 0.25, 0.5)
            LargeRing = SR.Does_Stiff_Ring_Exist(Elev_Top, 0.5, 0.25)
        End If

        ' Suffixes 1, 2 and 3 here and below mean small end, cone body and large end; these are
        ' the tensile allowables used by Check 2.
        Dim AllowStress1 As Single
        Dim AllowStress2 As Single
        Dim AllowStress3 As Single

        ' ASD uses Fu as-is; LRFD scales it by 1.5, so Fu 58,000 psi becomes 87,000.
        If ASD Then
            AllowStress1 = ElemTop.Fu(IsHot)
            AllowStress2 = ElemMid.Fu(IsHot)
            AllowStress3 = ElemBot.Fu(IsHot)
        Else  'LRFD
            AllowStress1 = ElemTop.Fu(IsHot) * 1.5
            AllowStress2 = ElemMid.Fu(IsHot) * 1.5
            AllowStress3 = ElemBot.Fu(IsHot) * 1.5
        End If

        Dim Sy1 As Single = ElemTop.Fy(IsHot)
        Dim Sy2 As Single = ElemMid.Fy(IsHot)
        Dim Sy3 As Single = ElemBot.Fy(IsHot)
        Dim E1 As Single = ElemTop.E(IsHot)
        Dim E2 As Single = ElemMid.E(IsHot)
        Dim E3 As Single = ElemBot.E(IsHot)
        ' SigmaB values only appear in the report's Sa row; no check below compares against them.
        Dim SigmaB1 As Single = ElemTop.Allow(IsHot)
        Dim SigmaB2 As Single = ElemMid.Allow(IsHot)
        Dim SigmaB3 As Single = ElemBot.Allow(IsHot)
        ' Feet to inches; a cone from elevation 10 to 12 gives H = 24 in.
        Dim H As Single = (Elev_Top - Elev_Bot) * 12 'In
        Dim OD1 As Single = Dia1 * 12 'In
        Dim OD2 As Single = Dia2 * 12 'In
        ' Thickness comes from the riser elements, corroded if configured, not from Thk.
        Dim T1 As Single = ElemTop.Thick(IsCorroded) 'In
        Dim T2 As Single = ElemMid.Thick(IsCorroded) 'In
        Dim T3 As Single = ElemBot.Thick(IsCorroded) 'In

        ' A zero height or diameter would divide by zero in the cone angle and section properties,
        ' so the method returns Nothing. The CStr/Val round trip passes each value through its
        ' string form before the 0.01 comparison.
        If IsEqual(Val(CStr(H)), 0, 0.01) Or IsEqual(Val(CStr(OD1)), 0, 0.01) Or IsEqual(Val(CStr(OD2)), 0, 0.01) Then Return Nothing

        ' Half-apex angle in degrees. Example: OD1 48 in, OD2 72 in and H 24 in give
        ' atan(0.5*24/24) = atan(0.5), about 26.57 degrees.
        Dim BSAN As Single = Math.Atan(0.5 * (OD2 - OD1) / H) * 180 / Math.PI 'Angle in Degrees

        ' Section modulus pi*(OD^4 - ID^4)/(32*OD) with ID = OD - 2T; the cone column uses the
        ' small-end OD with the cone thickness.
        Dim SectMod1 As Single = Math.PI * (OD1 ^ 4 - (OD1 - 2 * T1) ^ 4) / (32 * OD1)
        Dim SectMod2 As Single = Math.PI * (OD1 ^ 4 - (OD1 - 2 * T2) ^ 4) / (32 * OD1)
        Dim SectMod3 As Single = Math.PI * (OD2 ^ 4 - (OD2 - 2 * T3) ^ 4) / (32 * OD2)
        ' pi*(OD*T - T^2) is the exact annulus area in expanded form; OD 48 and T 0.5 give
        ' pi*23.75, about 74.6 in².
        Dim Area1 As Single = Math.PI * (OD1 * T1 - T1 ^ 2)
        Dim Area2 As Single = Math.PI * (OD1 * T2 - T2 ^ 2)
        Dim Area3 As Single = Math.PI * (OD2 * T3 - T3 ^ 2)
        ' Resultant moment from the two transverse components; the axial force is taken as a
        ' magnitude, so tension and compression are treated alike.
        Dim Vert1 As Single = (SmallLoads.My ^ 2 + SmallLoads.Mz ^ 2) ^ 0.5
        Dim Vert2 As Single = Math.Abs(SmallLoads.Fx)
        Dim Vert3 As Single = (LargeLoads.My ^ 2 + LargeLoads.Mz ^ 2) ^ 0.5
        Dim Vert4 As Single = Math.Abs(LargeLoads.Fx)
        Dim P1 As Single = Vert2
        Dim P2 As Single = Vert4
        Dim M1 As Single = Vert1
        Dim M2 As Single = Vert3

        P1 = Vert2
        P2 = Vert4
        Dim AxialStress1 As Single = P1 / Area1
        ' Cone-body stresses divide the small-end load by the cone section times cos(angle),
        ' raising them by 1/cos; at 26.57 degrees that factor is about 1.118.
        Dim AxialStress2 As Single = P1 / (Area2 * Math.Cos(BSAN * Math.PI / 180))
        Dim AxialStress3 As Single = P2 / Area3
        M1 = Vert1
        M2 = Vert3
        Dim BendStress1 As Single = M1 / SectMod1
        Dim BendStress2 As Single = M1 / (SectMod2 * Math.Cos(BSAN * Math.PI / 180))
        Dim BendStress3 As Single = M2 / SectMod3
        ' Local junction bending stress 0.6*T*sqrt(OD*(T + Tcone))*(fa + fb)*tan(angle)/T^2. The
        ' cone column reuses the small-end numerator but divides by the cone thickness squared. A
        ' zero angle makes tan 0, so these stresses vanish.
        Dim BendpStress1 As Single = 0.6 * T1 * Math.Sqrt(OD1 * (T1 + T2)) * (AxialStress1 + BendStress1) * Math.Tan(BSAN * Math.PI / 180) / T1 ^ 2
        Dim BendpStress2 As Single = 0.6 * T1 * Math.Sqrt(OD1 * (T1 + T2)) * (AxialStress1 + BendStress1) * Math.Tan(BSAN * Math.PI / 180) / T2 ^ 2
        Dim BendpStress3 As Single = 0.6 * T3 * Math.Sqrt(OD2 * (T3 + T2)) * (AxialStress3 + BendStress3) * Math.Tan(BSAN * Math.PI / 180) / T3 ^ 2
        ' Junction hoop stress 0.45*sqrt(OD/T)*(fa + fb)*tan(angle); the cone column is again
        ' driven by the small-end stress.
        Dim HoopStress1 As Single = 0.45 * (OD1 / T1) ^ 0.5 * (AxialStress1 + BendStress1) * Math.Tan(BSAN * Math.PI / 180)
        Dim HoopStress2 As Single = 0.45 * (OD1 / T2) ^ 0.5 * (AxialStress1 + BendStress1) * Math.Tan(BSAN * Math.PI / 180)
        Dim HoopStress3 As Single = 0.45 * (OD2 / T3) ^ 0.5 * (AxialStress3 + BendStress3) * Math.Tan(BSAN * Math.PI / 180)
        ' Elastic hoop buckling 0.4*E*T/OD; the cone column copies the small-end value. Example: E
        ' 29,000,000 psi, T 0.5 and OD 48 give 120,833 psi.
        Dim Fhe1 As Single = 0.4 * E1 * T1 / OD1
        Dim Fhe2 As Single = Fhe1
        Dim Fhe3 As Single = 0.4 * E3 * T3 / OD2
        Dim Fhc1 As Single
        Dim Fhc2 As Single
        Dim Fhc3 As Single

        ' Piecewise hoop capacity chosen by Fhe relative to yield. Example with Fy 36,000 and Fhe
        ' 120,833: Fhe exceeds 1.6*Fy = 57,600 but not 6.2*Fy = 223,200, so Fhc = 1.31*36000/(1.15
        ' + 36000/120833), about 32,570 psi.
        If Fhe1 <= 0.55 * Sy1 Then
            Fhc1 = Fhe1
        ElseIf Fhe1 > 0.55 * Fhe1 And Fhe1 <= 1.6 * Sy1 Then
            Fhc1 = 0.45 * Sy1 + 0.18 * Fhe1
        ElseIf Fhe1 > 1.6 * Sy1 And Fhe1 <= 6.2 * Sy1 Then
            Fhc1 = 1.31 * Sy1 / (1.15 + Sy1 / Fhe1)
        Else
            Fhc1 = Sy1
        End If
        ' LRFD raises the hoop capacity by 1.5, the same factor applied to Fu above; the cone
        ' column then copies this already-scaled value.
        If ASD = False Then Fhc1 = Fhc1 * 1.5

        Fhc2 = Fhc1
        ' Same piecewise rule for the large end, using its own Fy and Fhe.
        If Fhe3 <= 0.55 * Sy3 Then
            Fhc3 = Fhe3
        ElseIf Fhe3 > 0.55 * Fhe3 And Fhe3 <= 1.6 * Sy3 Then
            Fhc3 = 0.45 * Sy3 + 0.18 * Fhe3
        ElseIf Fhe3 > 1.6 * Sy3 And Fhe3 <= 6.2 * Sy3 Then
            Fhc3 = 1.31 * Sy3 / (1.15 + Sy3 / Fhe3)
        Else
            Fhc3 = Sy3
        End If
        If ASD = False Then Fhc3 = Fhc3 * 1.5

        ' Elastic axial buckling 0.6*E*T/OD per column; the cone uses its own E and thickness over
        ' the small-end OD.
        Dim Fxe1 As Single = 0.6 * E1 * T1 / OD1
        Dim Fxe2 As Single = 0.6 * E2 * T2 / OD1
        Dim Fxe3 As Single = 0.6 * E3 * T3 / OD2
        Dim Fxc1 As Single
        Dim Fxc2 As Single
        Dim Fxc3 As Single

        ' Local buckling capacity is full yield when OD/T is 60 or less, otherwise the smaller of
        ' Fxe and Fy*(1.64 - 0.23*(OD/T)^0.25). Example: OD 48 and T 0.5 give OD/T 96 and a factor
        ' of about 0.92, so Fxc is about 33,120 psi at Fy 36,000, since Fxe = 181,250 is higher.
        If OD1 / T1 <= 60 Then
            Fxc1 = Sy1
        ElseIf Sy1 * (1.64 - 0.23 * (OD1 / T1) ^ 0.25) >= Fxe1 Then
            Fxc1 = Fxe1
        Else
            Fxc1 = Sy1 * (1.64 - 0.23 * (OD1 / T1) ^ 0.25)
        End If

        ' The cone's slenderness is OD1/T2 multiplied by cos(angle), which lowers the ratio as the
        ' cone gets steeper.
        If OD1 / T2 * Math.Cos(BSAN * Math.PI / 180) <= 60 Then
            Fxc2 = Sy2
        ElseIf Sy2 * (1.64 - 0.23 * (OD1 / T2 * Math.Cos(BSAN * Math.PI / 180)) ^ 0.25) >= Fxe2 Then
            Fxc2 = Fxe2
        Else
            Fxc2 = Sy2 * (1.64 - 0.23 * (OD1 / T2 * Math.Cos(BSAN * Math.PI / 180)) ^ 0.25)
        End If

        If OD2 / T3 <= 60 Then
            Fxc3 = Sy3
        ElseIf Sy3 * (1.64 - 0.23 * (OD2 / T3) ^ 0.25) >= Fxe3 Then
            Fxc3 = Fxe3
        Else
            Fxc3 = Sy3 * (1.64 - 0.23 * (OD2 / T3) ^ 0.25)
        End If

        Dim Fb11 As Single
        Dim Fb12 As Single
        Dim Fb13 As Single

        ' Allowable stress is 0.6*Fxc for ASD and 0.9*Fxc for LRFD; 33,120 psi gives 19,872 or
        ' 29,808.
        If ASD Then
            Fb11 = 0.6 * Fxc1
            Fb12 = 0.6 * Fxc2
            Fb13 = 0.6 * Fxc3
        Else
            Fb11 = 0.9 * Fxc1
            Fb12 = 0.9 * Fxc2
            Fb13 = 0.9 * Fxc3
        End If

        ' Check 1 compares axial plus bending stress with Fb per column; each ratio feeds the
        ' table, and any failure marks Result FAIL.
        Dim RS1 As Single = AxialStress1 + BendStress1
        Dim RS2 As Single = AxialStress2 + BendStress2
        Dim RS3 As Single = AxialStress3 + BendStress3
        Dim airx1 As Single = RS1 / Fb11
        Dim airy1 As Single = RS2 / Fb12
        Dim airz1 As Single = RS3 / Fb13
        Dim ChkS1 As String
        Dim ChkC1 As String
        Dim ChkL1 As String

        If RS1 <= Fb11 Then
            ChkS1 = "PASS"
        Else
            ChkS1 = "FAIL"
            Result = "FAIL"
        End If

        If RS2 <= Fb12 Then
            ChkC1 = "PASS"
        Else
            ChkC1 = "FAIL"
            Result = "FAIL"
        End If

        If RS3 <= Fb13 Then
            ChkL1 = "PASS"
        Else
            ChkL1 = "FAIL"
            Result = "FAIL"
        End If

        ' Check 2 adds the local bending stress and compares the total against the tensile
        ' allowables derived from Fu.
        Dim RTS1 As Single = AxialStress1 + BendStress1 + BendpStress1
        Dim RTS2 As Single = AxialStress2 + BendStress2 + BendpStress2
        Dim RTS3 As Single = AxialStress3 + BendStress3 + BendpStress3
        Dim airx1a As Single = RTS1 / AllowStress1
        Dim airy1a As Single = RTS2 / AllowStress2
        Dim airz1a As Single = RTS3 / AllowStress3
        Dim ChkS2 As String
        Dim ChkC2 As String
        Dim ChkL2 As String

        If RTS1 <= AllowStress1 Then
            ChkS2 = "PASS"
        Else
            ChkS2 = "FAIL"
            Result = "FAIL"
        End If

        If RTS2 <= AllowStress2 Then
            ChkC2 = "PASS"
        Else
            ChkC2 = "FAIL"
            Result = "FAIL"
        End If

        If RTS3 <= AllowStress3 Then
            ChkL2 = "PASS"
        Else
            ChkL2 = "FAIL"
            Result = "FAIL"
        End If

        ' Check 3 limits hoop stress to the smaller of Fb and half the hoop capacity. For the cone
        ' column both the ratio and the hoop stress are set to 0 after being computed, so its hoop
        ' check and reported hoop stress read zero.
        Dim HLD1 As Single = Math.Min(Fb11, 0.5 * Fhc1)
        Dim HRat1 As Single = HoopStress1 / HLD1
        Dim HLD2 As Single = Math.Min(Fb12, 0.5 * Fhc2)
        Dim HRat2 As Single = 0
        HoopStress2 = 0
        Dim HLD3 As Single = Math.Min(Fb13, 0.5 * Fhc3)
        Dim HRat3 As Single = HoopStress3 / HLD3
        Dim ChkS3 As String
        Dim ChkC3 As String
        Dim ChkL3 As String

        If HoopStress1 <= HLD1 Then
            ChkS3 = "PASS"
        Else
            ChkS3 = "FAIL"
            Result = "FAIL"
        End If

        If HoopStress2 <= HLD2 Then
            ChkC3 = "PASS"
        Else
            ChkC3 = "FAIL"
            Result = "FAIL"
        End If

        If HoopStress3 <= HLD3 Then
            ChkL3 = "PASS"
        Else
            ChkL3 = "FAIL"
            Result = "FAIL"
        End If

        ' Recomputes each hoop limit with If/Else; the results equal the Math.Min values above, so
        ' HRat1H and HRat3H match HRat1 and HRat3, and HRat2H is 0 whenever HLD2 is nonzero.
        If Fb11 < 0.5 * Fhc1 Then
            HLD1 = Fb11
        Else
            HLD1 = 0.5 * Fhc1
        End If

        Dim HRat1H As Single = HoopStress1 / HLD1

        If Fb12 < 0.5 * Fhc2 Then
            HLD2 = Fb12
        Else
            HLD2 = 0.5 * Fhc2
        End If

        Dim HRat2H As Single = HoopStress2 / HLD2

        If Fb13 < 0.5 * Fhc3 Then
            HLD3 = Fb13
        Else
            HLD3 = 0.5 * Fhc3
        End If

        Dim HRat3H As Single = HoopStress3 / HLD3

        Dim RatioMax As Single = New Single() {airx1, airy1, airz1, airx1a, airy1a, airz1a, HRat1, HRat2, HRat3}.Max()
        RatioMax = New Single() {RatioMax, HRat1H, HRat2H, HRat3H, 0}.Max()
        If RatioMax >= OverallRatio Then OverallRatio = RatioMax

        Dim SR1 As String
        Dim SR2 As String
        Dim SR3 As String
        Dim RingFlag As Integer

        ' An end needs a ring when any of its three checks fails, and a missing ring at that end
        ' fails the result.
        If ChkS1 = "PASS" And ChkS2 = "PASS" And ChkS3 = "PASS" Then
            SR1 = "Not Req'd"
        Else
            SR1 = "Ring Req'd"
            RingFlag = 1
            If SmallRing Is Nothing Then Result = "FAIL"
        End If

        If ChkC1 = "PASS" And ChkC2 = "PASS" And ChkC3 = "PASS" Then
            SR2 = "Cone OK"
        Else
            ' Failing cone checks are reported as Cone OK only when rings exist at both ends;
            ' whether those rings are adequate is judged later.
            If SmallRing IsNot Nothing And LargeRing IsNot Nothing Then
                SR2 = "Cone OK"
            Else
                SR2 = "Cone Too Thin"
                Result = "FAIL"
            End If
        End If

        If ChkL1 = "PASS" And ChkL2 = "PASS" And ChkL3 = "PASS" Then
            SR3 = "Not Req'd"
        Else
            SR3 = "Ring Req'd"
            If LargeRing Is Nothing Then Result = "FAIL"
        End If

        Dim TempSR1 As String
        Dim TempSR3 As String
        If Flipped > 0 Then
            TempSR1 = SR1
            TempSR3 = SR3
            SR1 = TempSR3
            SR3 = TempSR1
        End If

        'Get the stiffening rings.
        Dim UseCorroded As Boolean = True
        Dim A_Small As Single
        Dim I_Small As Single
        Dim S_Small As Single
        Dim A_Large As Single
        Dim I_Large As Single
        Dim S_Large As Single

        ' An absent ring contributes zero area, inertia and modulus, which makes its
        ' required/actual ratios below infinite.
        If SmallRing IsNot Nothing Then
            A_Small = SmallRing.SectProp(UseCorroded).Comb_Area
            I_Small = SmallRing.SectProp(UseCorroded).Comb_Iy
            S_Small = SmallRing.SectProp(UseCorroded).Comb_Sy
        Else
            A_Small = 0
            I_Small = 0
            S_Small = 0
        End If

        If LargeRing IsNot Nothing Then
            A_Large = LargeRing.SectProp(UseCorroded).Comb_Area
            I_Large = LargeRing.SectProp(UseCorroded).Comb_Iy
            S_Large = LargeRing.SectProp(UseCorroded).Comb_Sy
        Else
            A_Large = 0
            I_Large = 0
            S_Large = 0
        End If

        Dim RingResult As String = "PASS"
        Dim Ar_Small As Single
        Dim Ar_Large As Single
        Dim Ir_Small As Single
        Dim Ir_Large As Single

        ' Required ring area T*OD*(fa + fb)*tan(angle)/Fy, or zero when no ring is needed.
        ' Example: T 0.5, OD 48, fa + fb 10,000 psi, tan 0.5 and Fy 36,000 give about 3.33 in².
        If SR1 <> "Not Req'd" Then
            Ar_Small = T1 * OD1 * (AxialStress1 + BendStress1) * Math.Tan(BSAN * Math.PI / 180) / Sy1
        Else
            Ar_Small = 0
        End If

        If SR3 <> "Not Req'd" Then
            Ar_Large = T3 * OD2 * (AxialStress3 + BendStress3) * Math.Tan(BSAN * Math.PI / 180) / Sy3
        Else
            Ar_Large = 0
        End If

        ' Required ring inertia T*OD*(OD + DiaAdd)^2*(fa + fb)*tan(angle)/(8*E), using that end's
        ' shell thickness, diameter and modulus.
        If SR1 <> "Not Req'd" Then
            Ir_Small = T1 * OD1 * (OD1 + DiaAdd_Small) ^ 2 * (AxialStress1 + BendStress1) * Math.Tan(BSAN * Math.PI / 180) / 8 / E1
        Else
            Ir_Small = 0
        End If

        If SR3 <> "Not Req'd" Then
            Ir_Large = T3 * OD2 * (OD2 + DiaAdd_Large) ^ 2 * (AxialStress3 + BendStress3) * Math.Tan(BSAN * Math.PI / 180) / 8 / E3
        Else
            Ir_Large = 0
        End If

        Dim RingChk_Small As String
        Dim RingChk_Large As String

        ' The ring ratio is the larger of the area and inertia ratios. A missing ring divides by
        ' zero, and the resulting infinity is replaced by 9.0E+99 so it still compares as a
        ' failure.
        If SR1 <> "Not Req'd" Then
            RingRatio_Small = New Single() {Ar_Small / A_Small, Ir_Small / I_Small}.Max()
            If Double.IsInfinity(RingRatio_Small) Then RingRatio_Small = 9.0E+99
            If RingRatio_Small <= 1 Then
                RingChk_Small = "PASS"
                RingFlag = 0
            Else
                RingChk_Small = "FAIL"
                RingFlag = 1
                RingResult = "FAIL"
                Result = "FAIL"
            End If
        Else
            RingChk_Small = "PASS"
        End If

        ' A cone Check 1 ratio above 1 fails the result even when rings were provided.
        If airy1 > 1 Then Result = "FAIL"

        If SR3 <> "Not Req'd" Then
            RingRatio_Large = New Single() {Ar_Large / A_Large, Ir_Large / I_Large}.Max()
            If Double.IsInfinity(RingRatio_Large) Then RingRatio_Large = 9.0E+99
            If RingRatio_Large <= 1 Then
                RingChk_Large = "PASS"
                RingFlag = 0
            Else
                RingChk_Large = "FAIL"
                RingFlag = 1
                RingResult = "FAIL"
                Result = "FAIL"
            End If
        Else
            RingChk_Large = "PASS"
        End If

        ' A thin cone is accepted when every required ring passed its adequacy check.
        If SR2 = "Cone Too Thin" AndAlso (SR1 <> "Ring Req'd" OrElse RingChk_Small <> "FAIL") AndAlso (SR3 <> "Ring Req'd" OrElse RingChk_Large <> "FAIL") Then Result = "PASS"

        OUTPUT.AddBlank()
        ' The three report columns are Small, Cone and Large, matching suffixes 1, 2 and 3;
        ' stresses are held in psi and divided by 1000 to print ksi.
        OUTPUT.AddLine(String.Format("{0,76}{1,15}{2,15}", "Small", "Cone", "Large"), Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Bold)
        OUTPUT.Add1Desc3Cols("Ht", "Height of Cone", 0, H, 0, PublicUnits.Unit.Length.In_mm, "ENGLISH", Nothing)
        OUTPUT.Add1Desc3Cols("OD", "Outer Diameter", OD1, 0, OD2, PublicUnits.Unit.Length.In_mm, "ENGLISH", Nothing)
        OUTPUT.Add1Desc3Cols("T", "Thickness", T1, T2, T3, PublicUnits.Unit.Length.In_mm, "ENGLISH", Nothing)
        OUTPUT.Add1Desc3Cols("Fys", "Yield Stress", Sy1 / 1000, Sy2 / 1000, Sy3 / 1000, PublicUnits.Unit.Stress.Ksi_Mpa.Places2, "ENGLISH", Nothing)
        OUTPUT.Add1Desc3Cols("E", "Modulus of Elasticity", E1 / 1000, E2 / 1000, E3 / 1000, PublicUnits.Unit.Stress.Ksi_Mpa.Places2, "ENGLISH", Nothing)
        OUTPUT.Add1Desc3Cols("Sa", "Allowable Axial Stress", SigmaB1 / 1000, SigmaB2 / 1000, SigmaB3 / 1000, PublicUnits.Unit.Stress.Ksi_Mpa.Places2, "ENGLISH", Nothing)
        OUTPUT.Add1Desc3Cols("Ft", "Tensile Stress", AllowStress1 / 1000, AllowStress2 / 1000, AllowStress3 / 1000, PublicUnits.Unit.Stress.Ksi_Mpa.Places2, "ENGLISH", Nothing)
        OUTPUT.AddBlank()
        ' Moments are divided by 12000 and forces by 1000, printing inch-pound loads as kip-ft and
        ' kips; the cone column shows 0 because loads are only given at the ends.
        OUTPUT.Add1Desc3Cols("M", "Overturning Moment", Vert1 / 12000, 0, Vert3 / 12000, PublicUnits.Unit.Moment.Kft_KNm, "ENGLISH", Nothing)
        OUTPUT.Add1Desc3Cols("V", "Vertical Axial Loading", Vert2 / 1000, 0, Vert4 / 1000, PublicUnits.Unit.Force.Kip_KN, "ENGLISH", Nothing)
        OUTPUT.Add1Desc3Cols("Sx", "Section Modulus", SectMod1, SectMod2, SectMod3, PublicUnits.Unit.Volume.In_Cm, "ENGLISH", Nothing)
        OUTPUT.Add1Desc3Cols("Ax", "Cross Sectional Area", Area1, Area2, Area3, PublicUnits.Unit.Area.In_Cm, "ENGLISH", Nothing)
        OUTPUT.AddBlank()
        OUTPUT.AddLine("CALCULATE STRESSES:", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
        OUTPUT.Add1Desc3Cols("fa", "Axial Stress - V/Ax", AxialStress1 / 1000, AxialStress2 / 1000, AxialStress3 / 1000, PublicUnits.Unit.Stress.Ksi_Mpa.Places2, "ENGLISH", Nothing)
        OUTPUT.Add1Desc3Cols("fb", "Bending Strss - M/Sx", BendStress1 / 1000, BendStress2 / 1000, BendStress3 / 1000, PublicUnits.Unit.Stress.Ksi_Mpa.Places2, "ENGLISH", Nothing)
        OUTPUT.Add1Desc3Cols("fb'", "Localized Bending Stress", BendpStress1 / 1000, BendpStress2 / 1000, BendpStress3 / 1000, PublicUnits.Unit.Stress.Ksi_Mpa.Places2, "ENGLISH", Nothing)
        OUTPUT.Add1Desc3Cols("fh'", "Hoop Stress", HoopStress1 / 1000, HoopStress2 / 1000, HoopStress3 / 1000, PublicUnits.Unit.Stress.Ksi_Mpa.Places2, "ENGLISH", Nothing)
        OUTPUT.Add1Desc3Cols("Fhe", "Elas Hoop - 0.4*E*T/OD", Fhe1 / 1000, Fhe2 / 1000, Fhe3 / 1000, PublicUnits.Unit.Stress.Ksi_Mpa.Places2, "ENGLISH", Nothing)
        OUTPUT.Add1Desc3Cols("Fhc", "Hoop Comp - Fys", Fhc1 / 1000, Fhc2 / 1000, Fhc3 / 1000, PublicUnits.Unit.Stress.Ksi_Mpa.Places2, "ENGLISH", Nothing)
        OUTPUT.Add1Desc3Cols("FhcA", "Allow Hoop Comp-Fhc*.5", Fhc1 * 0.5 / 1000, Fhc2 * 0.5 / 1000, Fhc3 * 0.5 / 1000, PublicUnits.Unit.Stress.Ksi_Mpa.Places2, "ENGLISH", Nothing)
        OUTPUT.Add1Desc3Cols("Fxe", "Crit Elas-2*0.3*E*T/OD", Fxe1 / 1000, Fxe2 / 1000, Fxe3 / 1000, PublicUnits.Unit.Stress.Ksi_Mpa.Places2, "ENGLISH", Nothing)
        OUTPUT.Add1Desc3Cols("Fxc", "Crit Lcl Bklng ", Fxc1 / 1000, Fxc2 / 1000, Fxc3 / 1000, PublicUnits.Unit.Stress.Ksi_Mpa.Places2, "ENGLISH", Nothing)
        OUTPUT.Add1Desc3Cols("Stot", "Total Stress Check 1: fa + fb", RS1 / 1000, RS2 / 1000, RS3 / 1000, PublicUnits.Unit.Stress.Ksi_Mpa.Places2, "ENGLISH", Nothing)
        OUTPUT.Add1Desc3Cols("Stot1", "Total Stress Check 2: fa + fb + fbp", RTS1 / 1000, RTS2 / 1000, RTS3 / 1000, PublicUnits.Unit.Stress.Ksi_Mpa.Places2, "ENGLISH", Nothing)
        Dim FbDesc As String = If(ASD, "Allow Bend (ASD): .6*Fxc", "Allow Bend (LRFD): .9*Fxc")
        OUTPUT.Add1Desc3Cols("Fb", FbDesc, Fb11 / 1000, Fb12 / 1000, Fb13 / 1000, PublicUnits.Unit.Stress.Ksi_Mpa.Places2, "ENGLISH", Nothing)
        OUTPUT.Add1Desc3Cols("Fh", "Min(Fb, 0.5*Fhc)", Math.Min(Fb11, 0.5 * Fhc1) / 1000, Math.Min(Fb12, 0.5 * Fhc2) / 1000, Math.Min(Fb13, 0.5 * Fhc3) / 1000, PublicUnits.Unit.Stress.Ksi_Mpa.Places2, "ENGLISH", Nothing)
        OUTPUT.AddBlank()

        ' Parallel lists build the summary table; each row added to CheckNames must get exactly
        ' one entry in every ratio and result list, or the columns fall out of step.
        Dim SmallRatios As New List(Of Object)
        Dim LargeRatios As New List(Of Object)
        Dim ConeRatios As New List(Of Object)
        Dim CheckNames As New List(Of String)
        Dim SmallResults As New List(Of String)
        Dim ConeResults As New List(Of String)
        Dim LargeResults As New List(Of String)

        CheckNames.Add("Check 1: Stot / Fb")
        SmallRatios.Add(airx1)
        SmallResults.Add(ChkS1)
        ConeRatios.Add(airy1)
        ConeResults.Add(ChkC1)
        LargeRatios.Add(airz1)
        LargeResults.Add(ChkL1)

        CheckNames.Add("Check 2: Stot1 / Ft")
        SmallRatios.Add(airx1a)
        SmallResults.Add(ChkS2)
        ConeRatios.Add(airy1a)
        ConeResults.Add(ChkC2)
        LargeRatios.Add(airz1a)
        LargeResults.Add(ChkL2)

        CheckNames.Add("Check 3: fh' < Fh")
        SmallRatios.Add(HRat1)
        SmallResults.Add(ChkS3)
        ConeRatios.Add(HRat2)
        ConeResults.Add(ChkC3)
        LargeRatios.Add(HRat3)
        LargeResults.Add(ChkL3)

        ' Per-column maximum over the three checks; these fill the Stiff Ring Req'd? row and the
        ' final MaxRatio.
        Dim MaxSmall As Single = New Single() {airx1, airx1a, HRat1}.Max()
        Dim MaxCone As Single = New Single() {airy1, airy1a, HRat2}.Max()
        Dim MaxLarge As Single = New Single() {airz1, airz1a, HRat3}.Max()

        CheckNames.Add("Stiff Ring Req'd?")
        SmallRatios.Add(MaxSmall)
        SmallResults.Add(SR1)
        ConeRatios.Add(MaxCone)
        ConeResults.Add(SR2)
        LargeRatios.Add(MaxLarge)
        LargeResults.Add(SR3)

        ' The Stiff Ring Adequate? row exists only when either end needs a ring; every column then
        ' adds one entry, with 0 and N/A where that end needs none.
        Dim RingReq As Boolean
        If SR1 = "Ring Req'd" Or SR3 = "Ring Req'd" Then
            RingReq = True
            CheckNames.Add("Stiff Ring Adequate?")
        Else
            RingReq = False
        End If

        ' Result restarts at PASS for the ring-adequacy stage and final messages below.
        Result = "PASS"

        Dim SmallOut As ClsOutput_Collection
        Dim AreaRatio_Small As Double
        Dim IRatio_Small As Double
        Dim MaxRing_Small As Double
        ' Small-end ring detail compares required and actual area and inertia; the Fy and E shown
        ' belong to the small-end shell element, not to the ring.
        If SR1 = "Ring Req'd" Then
            SmallOut = New ClsOutput_Collection
            If SmallRing IsNot Nothing Then
                AreaRatio_Small = Ar_Small / A_Small
                IRatio_Small = Ir_Small / I_Small
                MaxRing_Small = New Double() {AreaRatio_Small, IRatio_Small}.Max()
                SmallOut.AddLine("Stiffening Ring at Small End:", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
                SmallOut.Add("Type", "Stiffening Ring Type", SmallRing.Stiff_Ring_ID, PublicUnits.Unit.String)
                SmallOut.Add("Fy", "Yield Stress of Stiffening Ring", ElemTop.Fy(IsHot) / 1000, "ENGLISH", PublicUnits.Unit.Stress.Ksi_Mpa.Places2)
                SmallOut.Add("E", "Modulus of Elasticity of Stiffening Ring", ElemTop.E(IsHot) / 1000, "ENGLISH", PublicUnits.Unit.Stress.Ksi_Mpa.Places2)
                SmallOut.Add("Ar", "Required Area of Stiffening Ring", Ar_Small, "ENGLISH", PublicUnits.Unit.Area.In_Cm)
                SmallOut.Add("A", "Actual Area of Stiffening RIng", A_Small, "ENGLISH", PublicUnits.Unit.Area.In_Cm)
                SmallOut.Add("Aratio", "Unity Ratio for Area:  Ar / A", AreaRatio_Small, "ENGLISH", PublicUnits.Unit.Unity.Places3)
                SmallOut.Add("Ir", "Required Moment of Inertia of Stiffening Ring", Ir_Small, "ENGLISH", PublicUnits.Unit.MomOfInertia.In_Cm)
                SmallOut.Add("I", "Actual Moment of Inertia of Stiffening Ring", I_Small, "ENGLISH", PublicUnits.Unit.MomOfInertia.In_Cm)
                SmallOut.Add("Iratio", "Unity Ratio for Mom of I:  Ir / I", IRatio_Small, "ENGLISH", PublicUnits.Unit.Unity.Places3)
                SmallOut.AddBlank()
                If MaxRing_Small > 1 Then
                    Result = "FAIL"
                    SmallResults.Add("FAIL")
                Else
                    SmallResults.Add("PASS")
                End If
                SmallRatios.Add(MaxRing_Small)
            Else
                ' A required ring is missing, so the table shows ratio 99 and FAIL, and a red note
                ' explains the failure.
                SmallRatios.Add(99)
                SmallResults.Add("FAIL")
                SmallOut.AddLine("A Small end stiffening ring is required, but none has been provided.", Colors.Red, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
                SmallOut.AddLine("Therefore the design of the cone is Failing.", Colors.Red, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
                Result = "FAIL"
            End If
            OUTPUT.Add(SmallOut)
        Else
            If RingReq Then
                SmallRatios.Add(0)
                SmallResults.Add("N/A")
            End If
        End If

        If SR2 = "FAIL" Then Result = "FAIL"

        If RingReq Then
            ' The cone has no ring of its own, so its adequacy cell is 0 and N/A whenever that row
            ' exists.
            ConeRatios.Add(0)
            ConeResults.Add("N/A")
        End If

        Dim LargeOut As ClsOutput_Collection
        Dim AreaRatio_Large As Double
        Dim IRatio_Large As Double
        Dim MaxRing_Large As Double
        ' Same layout as the small end, using the large-end element and ring.
        If SR3 = "Ring Req'd" Then
            LargeOut = New ClsOutput_Collection
            If LargeRing IsNot Nothing Then
                AreaRatio_Large = Ar_Large / A_Large
                IRatio_Large = Ir_Large / I_Large
                MaxRing_Large = New Double() {AreaRatio_Large, IRatio_Large}.Max()
                LargeOut.AddLine("Stiffening Ring at Large End:", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
                LargeOut.Add("Type", "Stiffening Ring Type", LargeRing.Stiff_Ring_ID, PublicUnits.Unit.String)
                LargeOut.Add("Fy", "Yield Stress of Stiffening Ring", ElemBot.Fy(IsHot) / 1000, "ENGLISH", PublicUnits.Unit.Stress.Ksi_Mpa.Places2)
                LargeOut.Add("E", "Modulus of Elasticity of Stiffening Ring", ElemBot.E(IsHot) / 1000, "ENGLISH", PublicUnits.Unit.Stress.Ksi_Mpa.Places2)
                LargeOut.Add("Ar", "Required Area of Stiffening Ring", Ar_Large, "ENGLISH", PublicUnits.Unit.Area.In_Cm)
                LargeOut.Add("A", "Actual Area of Stiffening RIng", A_Large, "ENGLISH", PublicUnits.Unit.Area.In_Cm)
                LargeOut.Add("Aratio", "Unity Ratio for Area:  Ar / A", AreaRatio_Large, "ENGLISH", PublicUnits.Unit.Unity.Places3)
                LargeOut.Add("Ir", "Required Moment of Inertia of Stiffening Ring", Ir_Large, "ENGLISH", PublicUnits.Unit.MomOfInertia.In_Cm)
                LargeOut.Add("I", "Actual Moment of Inertia of Stiffening Ring", I_Large, "ENGLISH", PublicUnits.Unit.MomOfInertia.In_Cm)
                LargeOut.Add("Iratio", "Unity Ratio for Mom of I:  Ir / I", IRatio_Large, "ENGLISH", PublicUnits.Unit.Unity.Places3)
                LargeOut.AddBlank()
                If MaxRing_Large > 1 Then
                    Result = "FAIL"
                    LargeResults.Add("FAIL")
                Else
                    LargeResults.Add("PASS")
                End If
                LargeRatios.Add(MaxRing_Large)
            Else
                LargeRatios.Add(99)
                LargeResults.Add("FAIL")
                Result = "FAIL"
                LargeOut.AddLine("A Large end stiffening ring is required, but none has been provided.", Colors.Red, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
                LargeOut.AddLine("Therefore the design of the cone is Failing.", Colors.Red, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            End If
            OUTPUT.Add(LargeOut)
        Else
            If RingReq Then
                LargeRatios.Add(0)
                LargeResults.Add("N/A")
            End If
        End If

        ' Table columns are the check name followed by ratio and result pairs for Small, Cone and
        ' Large, with ratios printed to three decimals.
        Dim TableData As New ZalsaDex.Reports.Add.ClsTableData(Me, 0, "", Nothing, "", False, True, True)
        TableData.Cols.AddStrings(CheckNames, "Check", "", System.Windows.HorizontalAlignment.Center)
        TableData.Cols.AddCol("Small", "Ratio", PublicUnits.Unit.Unity.Places3, 2, 1, SmallRatios)
        TableData.Cols.AddStrings(SmallResults, "Small", "Result", System.Windows.HorizontalAlignment.Center)
        TableData.Cols.AddCol("Cone", "Ratio", PublicUnits.Unit.Unity.Places3, 2, 1, ConeRatios)
        TableData.Cols.AddStrings(ConeResults, "Cone", "Result", System.Windows.HorizontalAlignment.Center)
        TableData.Cols.AddCol("Large", "Ratio", PublicUnits.Unit.Unity.Places3, 2, 1, LargeRatios)
        TableData.Cols.AddStrings(LargeResults, "Large", "Result", System.Windows.HorizontalAlignment.Center)
        OUTPUT.Add(TableData.Output(Nothing, True))
        TableData = Nothing

        ' With rings required and at least one present, MaxRatio is the largest of the two ring
        ' ratios and MaxCone. A ring ratio for an end needing none stays 0, and one for a required
        ' but missing ring is 9.0E+99. Example: small ring ratio 0.8, no large ring needed and
        ' MaxCone 1.2 give MaxRatio 1.2 and the cone-thickness failure line.
        If RingReq Then
            If SmallRing IsNot Nothing Or LargeRing IsNot Nothing Then
                If RingRatio_Small > 1 Or RingRatio_Large > 1 Then
                    OUTPUT.AddLine("The cone requires one or more stiffening rings but the rings provided are", Colors.Red, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
                    OUTPUT.AddLine("not adequate to satisfy the requirements; therefore, the cone design has FAILED", Colors.Red, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
                    Result = "FAIL"
                    MaxRatio = New Double() {RingRatio_Small, RingRatio_Large, MaxCone}.Max()
                Else
                    If MaxCone > 1 Then
                        OUTPUT.AddLine("The cone thickness Is Not adequate and so the cone analysis has FAILED", Colors.Red, System.Windows.HorizontalAlignment.Center, 12, General.HTMLFontStyle.Regular)
                        Result = "FAIL"
                    Else
                        OUTPUT.AddLine("Although there are some indications Of FAIL above subsequent checks have verified", Colors.Green, System.Windows.HorizontalAlignment.Center, 12, General.HTMLFontStyle.Regular)
                        OUTPUT.AddLine("that the stiffening rings address all problems And the cone design Is acceptable.", Colors.Green, System.Windows.HorizontalAlignment.Center, 12, General.HTMLFontStyle.Regular)
                        Result = "PASS"
                    End If
                    MaxRatio = New Double() {RingRatio_Small, RingRatio_Large, MaxCone}.Max()
                End If
            Else
                ' Rings are required but none are present, so MaxRatio is at least 99.
                MaxRatio = New Single() {99, 99, MaxCone}.Max()
            End If
        Else
            ' With no rings required, only the cone's ratio picks the message, while MaxRatio
            ' still takes the worst of all three columns.
            If MaxCone > 1 Then
                OUTPUT.AddLine("The cone thickness Is Not adequate And so the cone analysis has failed", Colors.Red, System.Windows.HorizontalAlignment.Center, 12, General.HTMLFontStyle.Regular)
                Result = "FAIL"
            Else
                OUTPUT.AddLine("All cone analysis checks Passed And the cone design Is Acceptable", Colors.Green, System.Windows.HorizontalAlignment.Center, 12, General.HTMLFontStyle.Regular)
                Result = "PASS"
            End If
            MaxRatio = New Single() {MaxSmall, MaxLarge, MaxCone}.Max()
        End If

        OUTPUT.AddBlank()
        ' The returned OutputResult pairs the whole report with ToResult applied to the same
        ' MaxRatio handed back by reference.
        Return New OutputResult(OUTPUT, ToResult(MaxRatio))
    End Function

#End Region

End Class

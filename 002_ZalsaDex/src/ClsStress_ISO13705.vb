' Checks the stack shell for compressive stress under ISO 13705, on either an allowable-stress
' basis or a limit-state basis, and it also checks stiffening rings and builds the default load
' combinations. Method picks the basis. AllowableStresses fills the hot and cold allowable
' collections with one entry per riser element. ActualStresses then reads those entries by element
' index for each stress combination, so AllowableStresses must run first and the element order
' must not change between the two calls. The actual-stress pass turns FEA member end forces into
' axial and bending stress and a unity ratio. It keeps the worst result per element for a summary
' table and feeds the shared WorstRisStresses list. FileIO saves and restores Method under a key
' prefixed with Code_Stress.
Imports System.Windows
Imports System.Windows.Media

''' <summary>
''' Holds one stack's ISO 13705 settings and the allowables computed for it; the instance is marked
''' serializable together with those cached collections.
''' </summary>
<Serializable()> Public Class ClsStress_ISO13705
    Inherits StressBase
    Implements IStressStandard
    ''' <summary>
    ''' Allowables built for the hot condition; entry i belongs to RisElems(i) and is rebuilt on
    ''' every AllowableStresses run.
    ''' </summary>
    Private Property AllowablesHot As New ClsAllow_ISO13705_Collection
    ''' <summary>
    ''' Allowables for the cold condition, indexed the same way as AllowablesHot.
    ''' </summary>
    Private Property AllowablesCold As New ClsAllow_ISO13705_Collection
    ''' <summary>
    ''' Selects the hot or cold collection from the flag, so callers can pass a combination's IsHot
    ''' straight in; the setter replaces the whole collection, not single entries.
    ''' </summary>
    Private Property Allowables(IsHot As Boolean) As ClsAllow_ISO13705_Collection
        Get
            If IsHot Then Return AllowablesHot Else Return AllowablesCold
        End Get
        Set(value As ClsAllow_ISO13705_Collection)
            If IsHot Then AllowablesHot = value Else AllowablesCold = value
        End Set
    End Property
    ''' <summary>
    ''' The code compares the basis text literally with "Allowable Stress"; any other value, "Limit
    ''' State" included, takes the limit-state path everywhere in this class.
    ''' </summary>
    Public Property Method As String
        Set(value As String)
            _Method = value
            Validate()
        End Set
        Get
            Return _Method
        End Get
    End Property
    Private _Method As String
    Private TT_Method As String
    ''' <summary>
    ''' Returns a fresh two-item list on each read; the method dropdown binds to it by the name
    ''' "MethodList".
    ''' </summary>
    Public ReadOnly Property MethodList As List(Of String)
        Get
            Return New List(Of String) From {"Allowable Stress", "Limit State"}
        End Get
    End Property
    ''' <summary>
    ''' Dropdown bound to the Method property, with TT_Method as its tooltip text.
    ''' </summary>
    Public Property MethodUI As UIDropDown
    Public Property Title As String
    Public Property TitleUI As UIEntry
    ''' <summary>
    ''' Entries shown in the editor for this standard: the title, the method dropdown and two
    ''' inherited options.
    ''' </summary>
    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            Return {TitleUI, MethodUI, InclMomEcc, IsDetailedOutput}
        End Get
    End Property
    Public Overrides Sub Validate()
    End Sub

    ''' <summary>
    ''' Sets the defaults: allowable-stress basis, moment eccentricity included, and the code key
    ''' "ISO13705", which FileIO uses to prefix its keys.
    ''' </summary>
    Public Sub New()
        ' Tooltip text is built first because the dropdown constructor on the next line takes it.
        TT_Method = MultiLine("Select Basis to be followed in Analysis:",
            "Allowable Stress = API Allowable-Stress Method",
            "Limit State      = ISO Limit-State Method")

        MethodUI = New UIDropDown(Me, "Method", "Method", TT_Method, "MethodUI") With {.Description = "Method to be used in Analysis", .BindItemSource = "MethodList"}
        Title = "Standard: ISO 13705 (API-560)"
        TitleUI = New UIEntry(Me, "Title", PublicConst.UITypes.Title, PublicUnits.Unit.String, Title, "ISO 13705 (API-560) 'Fired Heaters in General Refinery Service'", "TitleUI") With {.Description = Title}
        ' Assigned through the property setter, so Validate runs once during construction.
        Method = "Allowable Stress"
        InclMomEcc.Value = True
        FlangeMaxBoltSpacingMultiple = 0
        DisableFlangeMaxBoltSpacing.Value = False
        Code_Stress = "ISO13705"
        Header = "Stress ISO 13705"
    End Sub

    ''' <summary>
    ''' Builds a new instance with default settings and then copies the allowables, basis and title
    ''' onto it; the null-conditional leaves a collection as Nothing if the source has none.
    ''' </summary>
    Public Function Clone() As ClsStress_ISO13705
        Clone = New ClsStress_ISO13705
        With Clone
            .AllowablesCold = AllowablesCold?.Clone
            .AllowablesHot = AllowablesHot?.Clone
            ' Goes through the setter, so Validate runs again on the copy.
            .Method = Method
            .Title = Title
        End With
        ' Inherited settings are copied by CloneBase after the class-specific fields.
        Me.CloneBase(Clone.With)
        Return Clone.With
    End Function
    ''' <summary>
    ''' Inherited fields are read or written first; only then is the prefix extended, so Method's
    ''' key sits under the code name, e.g. "&lt;prefix&gt;ISO13705.Method" with the default
    ''' Code_Stress.
    ''' </summary>
    Public Overrides Sub FileIO(prefix As String) Implements IStressStandard.FileIO
        Me.FileIOStressBase(prefix)
        prefix = prefix & Code_Stress & "."
        ' "Allowable Stress" is passed as the fallback value for this key.
        LineIO(prefix & "Method", Method, "Allowable Stress")
    End Sub


#Region "Allowable Stresses"
    ''' <summary>
    ''' With guy wires there are two passes, i = 0 for hot and i = 1 for cold; with no guys only the
    ''' hot pass runs. In a lifting analysis IsHot is False on every pass, so only the cold set is
    ''' built. Each pass clears the collection it is about to fill and appends that basis's table to
    ''' the output.
    ''' </summary>
    Public Overloads Overrides Function AllowableStresses(TOCLevel As Integer) As ClsOutput_Collection
        Dim OutC As New ClsOutput_Collection

        ' Iter is 1 when NumGuys > 0, giving two loop passes; otherwise 0, giving one.
        Dim Iter = If(FEA.Riser.GuySys.NumGuys > 0, 1, 0)
        For i = 0 To Iter
            Dim IsHot = If(IsLiftAnal, False, i = 0)
            If IsHot Then AllowablesHot.Clear() Else AllowablesCold.Clear()

            ' The same Method test chooses the actual-stress routine, so both steps stay on one
            ' basis.
            If Method = "Allowable Stress" Then OutC.Add(Allow_Stress_ASD(TOCLevel, IsHot)) Else OutC.Add(Allow_Stress_Limit(TOCLevel, IsHot))
        Next

        Return OutC.With
    End Function
    Public Overrides Function ActualStresses(TOCLevel As Integer) As OutputResult
        If Method = "Allowable Stress" Then Return Actual_Stress_ASD(TOCLevel) Else Return Actual_Stress_Limit(TOCLevel)
    End Function

    ''' <summary>
    ''' For each riser element this builds the limit-state factors Rt, Ao, Ah and Scr and stores
    ''' them in the hot or cold collection, in element order. The actual-stress step later combines
    ''' them with the computed stresses. Example: OD 5 ft gives 60 in and R = 30; with t = 0.25, Rt
    ''' = 120 (≤ 212), so Ao = 0.83/√2.2 ≈ 0.5596, Ah ≈ 0.1887 + 0.4540 = 0.6427, and with E =
    ''' 29,000,000 psi Scr ≈ 146,200 psi.
    ''' </summary>
    Public Function Allow_Stress_Limit(TOCLevel As Integer, IsHot As Boolean) As ClsOutput_Collection
        Dim OutC As New ClsOutput_Collection
        OutC.AddHdr(TOCLevel, $"{RiserName}ISO13705 Limit Stress {IsHot.ToString_IsHot}",
                    $"{RiserName}Limit-State Stress Summary per ISO1 3705  (API-560) - ISO Limit-State Method {IsHot.ToString_IsHot}", "Ref ISO 13705 (API-560) 'Fired Heaters for General Refinery Service'", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)

        Dim AllowablesX = Allowables(IsHot)
        ' The collection is cleared here as well, so calling this routine directly does not append
        ' to old entries.
        AllowablesX.Clear()
        Dim ElevList As New List(Of Double)
        Dim ODList As New List(Of Double)
        Dim TList As New List(Of Double)
        Dim RTList As New List(Of Double)
        Dim FyList As New List(Of Double)
        Dim EList As New List(Of Double)
        Dim AoList As New List(Of Double)
        Dim AhList As New List(Of Double)
        Dim ScrList As New List(Of Double)


        For i = 0 To RisElems.Count - 1
            Dim RisElem = RisElems(i)
            Dim ElevB = RisElems.ElBot(RisElem)
            ' OD is stored in feet; times 12 gives inches for the shell formulas.
            Dim OD = RisElem.OD * 12
            ' Thickness is corroded or nominal according to the FEA configuration, not the IsHot
            ' flag.
            Dim t = RisElem.Thick(Config.Corroded)
            Dim E = RisElem.E(IsHot)
            Dim Fy = RisElem.Fy(IsHot)

            ' R is half of the OD in inches, and it is the value listed in the "R" column.
            Dim R = OD / 2

            Dim ASTDhx As New ClsAllow_ISO13705
            With ASTDhx
                .Rt = R / t

                ' The Ao curve changes at R/t = 212; at or below that value the first expression
                ' is used.
                .Ao = If(.Rt <= 212, 0.83 / (1 + 0.01 * .Rt) ^ 0.5, 0.7 / (0.1 + 0.01 * .Rt) ^ 0.5)
                .Ah = 0.1887 + 0.8113 * .Ao
                ' Scr has the units of E, psi here, since R and t are both in inches.
                .Scr = 0.605 * E * t / R
            End With

            ' The displayed elevation includes the global reference adjustment; the stored
            ' allowables carry no elevation.
            ElevList.Add(ElevB + GlobalVars.RefElevs.Elev_Adj)
            ODList.Add(R)
            TList.Add(t)
            ' Stresses are divided by 1000 so the ksi/MPa columns get ksi values from psi inputs.
            FyList.Add(Fy / 1000)
            RTList.Add(ASTDhx.Rt)
            EList.Add(E / 1000)
            AoList.Add(ASTDhx.Ao)
            AhList.Add(ASTDhx.Ah)
            ScrList.Add(ASTDhx.Scr / 1000)

            ' Added in loop order, so index i lines up with RisElems(i) when Actual_Stress_Limit
            ' reads AllowableStress(i).
            AllowablesX.Add(ASTDhx)
        Next

        With New Reports.Add.ClsTableData(Me, TOCLevel, $"{RiserName}ISO13705 Allowable Stress Table", Nothing, "", False, False, True)
            .Cols.AddDouble("Bot Elev", "", PublicUnits.Unit.Elevation.Places3, ElevList)
            .Cols.AddDouble("R", "", PublicUnits.Unit.Length.In_mm, ODList)
            .Cols.AddDouble("t", "", PublicUnits.Unit.Length.In_mm, TList)
            .Cols.AddDouble("R/t", "", PublicUnits.Unit.None.Places2, RTList)
            .Cols.AddDouble("Fy", "", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, FyList)
            .Cols.AddDouble("E", "", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, EList)
            .Cols.AddDouble("Ao", "", PublicUnits.Unit.None.Places3, AoList)
            .Cols.AddDouble("Ah", "", PublicUnits.Unit.None.Places3, AhList)
            .Cols.AddDouble("Scr", "", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, ScrList)
            .Notes.AddLine("R     = Mean Radius of Cylindrical Shell       t     = Corroded Thickness of Stack Shell")
            .Notes.AddLine("Fyld  = Yield Stress                           Scr   = Crit Elas Buckling: .605*E*t/r")
            .Notes.AddLine("Ao    = Eqn H.7 & H.8                          Ah    = Eqn H.9")
            ' Su depends on the actual stresses through A, so it is left for the actual-stress
            ' tables.
            .Notes.AddLine("Su    = Eqn H.4 or H.5 - Due to dependence on stress, Su is calculated in Act Stress tables")
            OutC.Add(.Output(Nothing, True))
        End With
        Return OutC
    End Function
    ''' <summary>
    ''' For each combination flagged for stress, this reads the end forces of every riser element's
    ''' member, computes fa, fb, A, Su, the allowable and the unity ratio, and writes one table per
    ''' combination. It keeps the worst result per element in ActStress_Hottest and pushes each
    ''' result into WorstRisStresses(i). The returned OutputResult carries the report output and the
    ''' worst collection's Result.
    ''' </summary>
    Public Function Actual_Stress_Limit(TOCLevel As Integer) As OutputResult
        Dim OutC As New ClsOutput_Collection
        Dim OutCLoadCases As New ClsOutput_Collection
        Dim RisElems = RiserSelected.RisElems
        Dim RisType = RiserSelected.RiserType
        Dim Name = RiserSelected.Name
        Dim Config = FEA.Config
        ' Single precision is enough because the factor is first rounded to four places.
        Dim SF As Single
        Dim ActStress_Hottest As New ClsActual_ISO13705_Collection
        ' Blank entries are created first so ActStress_Hottest(i) exists on the first comparison
        ' for each element.
        ActStress_Hottest.CreateBlanks(RisElems.Count)
        Dim IsCorroded = Config.Corroded

        Dim Title As String, Title1 As String, Title2 As String, LoadNum As String
        For ComboIndex = 0 To ComboLoads.Count - 1
            Dim Combo = ComboLoads(ComboIndex)
            If Combo.Stress Then
                SF = Combo.SF.Places4.Value
                ' Allowables follow the combination's own hot/cold state, while Fy below comes
                ' from the FEA configuration.
                Dim AllowableStress = Allowables(Combo.Config.IsHot)
                Dim ActStress = New ClsActual_ISO13705_Collection
                ' Combinations are numbered after all primary loads; e.g. 4 primary loads and
                ' ComboIndex 2 give LoadNum "7", which is also the key used to fetch end forces.
                Dim index = PrimaryLoads.Count + ComboIndex
                LoadNum = (index + 1).ToString
                For i = 0 To RisElems.Count - 1
                    Dim RisElem = RisElems(i)
                    Dim Fy = RisElem.Fy(Config.IsHot)
                    Dim MemberX = FEA.Members.GetMembNum(RisElem.MembNum)
                    Dim ActStressX As New ClsActual_ISO13705
                    Dim EndForces As ClsMembEndForce
                    ' The second argument picks the member end: 2 for a lifting analysis, 1
                    ' otherwise.
                    EndForces = If(IsLiftAnal, FEA.MemberEndForces.GetForces(MemberX.Num, 2, LoadNum, 0), FEA.MemberEndForces.GetForces(MemberX.Num, 1, LoadNum, 0))

                    With ActStressX
                        .ElBot = RisElems.ElBot(RisElem)
                        .LoadIndex = ComboIndex
                        ' Shear and moment are resultants of the two transverse components, e.g.
                        ' My = 300,000 and Mz = 400,000 give 500,000 before the division by 12.
                        .Shear = (EndForces.Fy ^ 2 + EndForces.Fz ^ 2) ^ 0.5
                        .Moment = (EndForces.My ^ 2 + EndForces.Mz ^ 2) ^ 0.5 / 12
                        ' The axial force is negated here and negated again for Fa, so Fa works
                        ' out to Fx / Area.
                        .Vertical = -EndForces.Fx
                        ' The eccentric moment from the vertical force times the centroid offset
                        ' (converted with /12) is added by magnitude, so it always increases the
                        ' moment's absolute value, whatever the sign of the vertical force.
                        If InclMomEcc Then
                            Dim DistCG = RisElem.Dist_Centroid(IsCorroded) / 12
                            Dim MomEcc = -.Vertical * DistCG
                            If .Moment < 0 Then .Moment = .Moment - Math.Abs(MomEcc) Else .Moment = .Moment + Math.Abs(MomEcc)
                        End If

                        Dim Area As Double = MemberX.Ax.SquareInches
                        Dim Sx As Double = MemberX.S.CubicInches
                        .Fa = -.Vertical / Area
                        ' Moment was divided by 12 above, so the factor 12 here gives Fb in the
                        ' units of the original end moment over Sx.
                        .Fb = .Moment * 12 / Sx

                        Dim AllowStress = AllowableStress(i)
                        ' A is a stress-weighted blend of Ao and Ah; e.g. Ao = 0.5596, Ah =
                        ' 0.6427, Fa = 2,000 and Fb = 6,000 give A = (1,119 + 3,856)/8,000 ≈
                        ' 0.622.
                        .A = (AllowStress.Ao * .Fa + AllowStress.Ah * .Fb) / (.Fa + .Fb)
                        ' The elastic branch is chosen by comparing A*Scr with Fy/2. For
                        ' example, Fy = 36,000 psi, Scr = 175,450 psi and A = 0.646 take the
                        ' inelastic branch. Then Fy/(A*Scr) = 0.318, raised to 0.6 gives 0.503,
                        ' and Su = 36,000 * (1 - 0.4123 * 0.503) ≈ 28,540 psi.
                        .Su = If(.A * AllowStress.Scr < Fy / 2,
                                     3 * .A * AllowStress.Scr / 4,
                                     Fy * (1 - 0.4123 * (Fy / (.A * AllowStress.Scr)) ^ 0.6))
                        ' The allowable divides Su by the combination's rounded safety factor, and
                        ' Case1 is the absolute combined stress over that allowable.
                        .Allow = .Su / SF
                        .Case1 = Math.Abs(.Fa + .Fb) / .Allow

                        ' LoadNum is stored as a number so the worst-case summary can show which
                        ' combination governed.
                        .LoadNum = Val(LoadNum)
                    End With

                    ' The controlling ratio is taken once and reused both for the worst-case
                    ' summary and for the shared worst-stress record.
                    Dim WorstRatio = ActStressX.WorstRatio(ActStressX.Controlling_Case)
                    Dim ActStress_WorstOverall = ActStress_Hottest(i)
                    ' Find_Worst_Act_Stress returns a new object only when this combination's
                    ' ratio is strictly higher, so ties keep the earlier combination.
                    ActStress_Hottest.SetItem(Find_Worst_Act_Stress(ActStress_WorstOverall, ActStressX), i)  'Find worst overall case for summary table
                    ActStress.Add(ActStressX)

                    Dim CheckStress = New ClsWorstRisStress
                    With CheckStress
                        .ElTop.Feet.Value = RisElem.Elevation
                        .ElBot.Feet.Value = RisElems.ElBot(RisElem)
                        .LoadNum.All.Value = LoadNum
                        .LoadCase = Combo.Desc_Long
                        ' Only Case1 is matched; if WorstRatio differs from Case1, ControllingCase
                        ' is left unset.
                        Select Case WorstRatio
                            Case ActStressX.Case1
                                .ControllingCase = ActStressX.Desc_Case1
                        End Select
                        .Ratio.Places3.Value = WorstRatio
                    End With

                    ' WorstRisStresses is inherited state indexed by element, so it gathers the
                    ' worst result across every combination and standard that writes to it.
                    Dim CheckStressOverall = WorstRisStresses(i)
                    CheckStressOverall.CheckWorst(CheckStress)
                Next

                Title1 = If(IsLiftAnal, $"{Name}Lifting Stress, Lift Angle = {Config.RiserAngle} Deg", $"{Name}Compressive Stress, Load # {LoadNum}")
                Title2 = If(IsLiftAnal, $"{Name}Lifting Stress per ISO 13705 (Limit-State), Load # {LoadNum}, Lift Angle = {Config.RiserAngle} Deg", $"{Name}Compressive Stress per ISO 13705 (Limit-State), Load # {LoadNum}")
                ' This header line goes into the per-combination table's third title slot and
                ' shows the rounded safety factor.
                Title = $"Load Combination #{LoadNum} {Combo.Desc_Long} ({Combo.Config.Description(False, False, GlobalValretroStack.StackSys.IsGap)}), FS = {Combo.SF.Places4}"

                'Output for each load case
                OutC.Add(Actual_Stress_Table_Limit(TOCLevel + 1, Title1, Title2, Title, ActStress, IsLiftAnal, False))

                ' The pressure check runs only when the combination has a nonzero pressure factor,
                ' the FEA model includes pressure and this is not a lifting run; it gets this
                ' combination's fa and fb lists.
                Dim Press = Combo.Load_Factors.Get_Factor("Pressure")
                If Press.IsNotZero And FEA.IsPressure And Not IsLiftAnal Then
                    Dim List_fa = ActStress.List_fa
                    Dim List_fb = ActStress.List_fb
                    OutCLoadCases.Add(Riser.Pressures.PressureStress(TOCLevel, RisType, FEA, Combo, List_fa, List_fb, WorstRisStresses))
                End If

            End If
        Next

        'Final Output for Worst Load Cases
        Dim TOCEntry = $"{Name}Compressive Stress, Worst Case"
        ' The worst-case table reuses Title1 and Title2 once the per-combination loop is done.
        Title1 = $"{Name}Compressive Stress per ISO 13705 (Limit-State), Worst Case"
        Title2 = "Highest Unity ratios for each member and the load case that produces it."

        Dim OutC_deleteme As New ClsOutput_Collection
        ' For normal runs the worst-case summary comes first, then the per-combination tables,
        ' then the pressure checks; lifting runs return only the per-combination tables.
        If Not IsLiftAnal Then
            OutC_deleteme.Add(Actual_Stress_Table_Limit(TOCLevel, TOCEntry, Title1, Title2, ActStress_Hottest, IsLiftAnal, True))
            OutC_deleteme.Add(OutC)
            OutC_deleteme.Add(OutCLoadCases)
        Else
            OutC_deleteme.Add(OutC)
        End If

        Return New OutputResult(OutC_deleteme.With, ActStress_Hottest.Result)
    End Function
    ''' <summary>
    ''' Turns one collection of actual-stress results into a report table, converting forces and
    ''' stresses to kips and ksi by dividing by 1000. It serves both the per-combination tables and
    ''' the worst-case summary; the load-number column appears only when WorstSummary is True.
    ''' </summary>
    Private Function Actual_Stress_Table_Limit(_TOCLevel As Integer, TOC_Entry As String, Title_Line1 As String, Title_Line2 As String, ActStress As ClsActual_ISO13705_Collection, LiftAnal As Boolean, WorstSummary As Boolean) As ClsOutput_Collection
        Dim ElevB As New List(Of Double)
        Dim Moment As New List(Of Double)
        Dim Vert As New List(Of Double)
        Dim Shear As New List(Of Double)
        Dim fo As New List(Of Double)
        Dim fh As New List(Of Double)
        Dim ftot As New List(Of Double)
        Dim Allow As New List(Of Double)
        Dim Case1 As New List(Of Double)
        Dim LoadNum_Worst As New List(Of Integer)
        Dim A As New List(Of Double)
        Dim Su As New List(Of Double)

        ' Rows follow the collection's order, which is riser element order for both callers.
        For i = 0 To ActStress.Count - 1
            Dim ActStressX = ActStress(i)
            With ActStressX
                ElevB.Add(.ElBot)
                Shear.Add(.Shear / 1000)
                Moment.Add(.Moment / 1000)
                Vert.Add(.Vertical / 1000)
                fo.Add(.Fa / 1000)
                fh.Add(.Fb / 1000)
                ftot.Add((.Fa + .Fb) / 1000)
                A.Add(.A)
                Su.Add(.Su / 1000)
                Allow.Add(.Allow / 1000)
                Case1.Add(.Case1)
                ' Load numbers are gathered only for the summary, keeping the list and the
                ' conditional column in step.
                If WorstSummary Then LoadNum_Worst.Add(.LoadNum)
            End With
        Next

        With New Reports.Add.ClsTableData(Me, _TOCLevel, TOC_Entry, Title_Line1, Title_Line2, False, True, True)
            ' Lifting runs label the elevation column "El"; other runs use "Bot El".
            If LiftAnal Then .Cols.AddDouble("El", "", PublicUnits.Unit.Elevation.Places3, ElevB) Else .Cols.AddDouble("Bot El", "", PublicUnits.Unit.Elevation.Places3, ElevB)
            .Cols.AddDouble("Shear", "", PublicUnits.Unit.Force.Kip_KN, Shear)
            .Cols.AddDouble("Moment", "", PublicUnits.Unit.Moment.Kft_KNm, Moment)
            .Cols.AddDouble("Vert", "", PublicUnits.Unit.Force.Kip_KN, Vert)
            .Cols.AddDouble("fo", "", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, fo)
            .Cols.AddDouble("fh", "", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, fh)
            .Cols.AddDouble("A", "", PublicUnits.Unit.None.Places3, A)
            .Cols.AddDouble("Su", "", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, Su)
            .Cols.AddDouble("Allow", "Comp", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, Allow)
            .Cols.AddDouble("Case1", "", PublicUnits.Unit.Unity.Places3, Case1)
            If WorstSummary Then .Cols.AddInteger(LoadNum_Worst, "Load", "Case")
            .Notes.AddLine("fo     = Axial Stress                    | fh    = Bending Stress")
            .Notes.AddLine("ftot   = Combined Axial & Bend: fo + fh  | Case1 = Unity Ratio: (fo+fh)/(Su/FS)")
            .Notes.AddLine("A      = Reduction Factor per:  (Ao*fo + Ah*fh) / (fo + fh) {Eqn H.6}")
            .Notes.AddLine("Su     = Design Buckling Stress:  3*A*Scr / 4                    [A*Scr < Fy/2]")
            .Notes.AddLine("Su     = {Eqn H.4 & H.5}          Fy*[1-0.4123*(Fy/A*Scr)^0.6]   [A*Scr >= Fy/2]")
            .Notes.AddLine("Allow  = Effective Allowable Compressive Stress:  Su / FS")
            Return .Output(Nothing, True)
        End With
    End Function
    ''' <summary>
    ''' For each riser element this builds the ISO 13705 allowable-stress limits H.1 and H.2 and
    ''' stores them in the hot or cold collection, in element order, for Actual_Stress_ASD. Example:
    ''' Fy = 36,000 psi, E = 29,000,000 psi, OD = 60 in, t = 0.25 in give H.1 = 18,000 psi and H.2 =
    ''' 4,060,000 / (60 × 4.222) ≈ 16,030 psi.
    ''' </summary>
    Public Function Allow_Stress_ASD(TOCLevel As Integer, IsHot As Boolean) As ClsOutput_Collection
        Dim OutC As New ClsOutput_Collection
        OutC.AddHdr(TOCLevel, $"{RiserName}ISO13705 Allowable Stress {IsHot.ToString_IsHot}",
                    $"{RiserName}Allowable Stress Summary per ISO1 3705  (API-560) - API Allowable-Stress Method {IsHot.ToString_IsHot}", "Ref ISO 13705 (API-560) 'Fired Heaters for General Refinery Service'", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)

        Dim AllowablesX = Allowables(IsHot)
        ' Clearing here keeps indexes aligned with RisElems even when this routine is called
        ' without AllowableStresses.
        AllowablesX.Clear()
        Dim ElevList As New List(Of Double)
        Dim ODList As New List(Of Double)
        Dim TList As New List(Of Double)
        Dim FyList As New List(Of Double)
        Dim H1List As New List(Of Double)
        Dim H2List As New List(Of Double)
        ' Declared as Object because AddCol takes Object lists.
        Dim AllowList As New List(Of Object)

        For i = 0 To RisElems.Count - 1
            Dim RisElem = RisElems(i)
            Dim ElevB = RisElems.ElBot(RisElem)
            Dim OD = RisElem.OD * 12
            Dim t = RisElem.Thick(Config.Corroded)
            Dim E = RisElem.E(IsHot)
            Dim Fy = RisElem.Fy(IsHot)

            Dim ASTDhx As New ClsAllow_ISO13705
            With ASTDhx
                .EqnH1 = 0.5 * Fy
                ' 0.004·E/Fy grows with stiffness relative to yield; in the example above it adds
                ' 3.222 to the 1 in the denominator.
                .EqnH2 = 0.56 * E * t / (OD * (1 + 0.004 * E / Fy))
            End With
            ElevList.Add(ElevB)
            ' The OD in inches is listed under the "D" column heading.
            ODList.Add(OD)
            TList.Add(t)
            FyList.Add(Fy / 1000)
            H1List.Add(ASTDhx.EqnH1 / 1000)
            H2List.Add(ASTDhx.EqnH2 / 1000)
            ' ASD is read from the allowable object; the table note describes it as the lesser of
            ' H.1 and H.2.
            AllowList.Add(ASTDhx.ASD / 1000)

            ' Entry i serves RisElems(i) when Actual_Stress_ASD reads AllowStress(i).
            AllowablesX.Add(ASTDhx)
        Next

        ' Nested one level below the header added above.
        With New Reports.Add.ClsTableData(Me, TOCLevel + 1, $"{RiserName}ISO13705 Allowable Stress Table", Nothing, "", False, False, True)
            .Cols.AddDouble("Elev", "", PublicUnits.Unit.Elevation.Places3, ElevList)
            .Cols.AddDouble("D", "", PublicUnits.Unit.Length.In_mm, ODList)
            .Cols.AddDouble("t", "", PublicUnits.Unit.Length.In_mm, TList)
            .Cols.AddDouble("Fy", "", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, FyList)
            .Cols.AddDouble("Eqn", "H.1", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, H1List)
            .Cols.AddDouble("Eqn", "H.2", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, H2List)
            .Cols.AddCol("Allow", "Comp", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, 2, 1, AllowList)
            .Notes.AddLine("D     = Mean Diameter (Corroded)      t     = Corroded Thickness of Stack Shell")
            .Notes.AddLine("he    = Effective Ht for Buckling     Fy    = Yield stress of Stack")
            .Notes.AddLine("EqnH1 = 0.5 * Fy                      EqnH2 = 0.56*E*t / [D*(1+0.004*E/Fy)]")
            .Notes.AddLine("Allow = Allowable Compressive stress  Min(EqnH1, EqnH2)")
            OutC.Add(.Output(Nothing, True))
        End With
        Return OutC
    End Function
    ''' <summary>
    ''' Allowable-stress version of the actual-stress pass: for each stress combination it reads
    ''' element end forces, computes fa and fb, and divides their absolute sum by the stored ASD
    ''' limit. It then tracks per-element worst results and WorstRisStresses as the limit-state
    ''' version does. The combination's safety factor is not applied here; the allowable is the
    ''' stored ASD directly.
    ''' </summary>
    Public Overloads Function Actual_Stress_ASD(TOCLevel As Integer) As OutputResult
        Dim OutC As New ClsOutput_Collection
        Dim OutCLoadCases As New ClsOutput_Collection

        Dim ActStress_Hottest As New ClsActual_ISO13705_Collection
        ' Blank worst entries are sized from FEA.RisElems, while the loop below runs over
        ' RisElems.
        ActStress_Hottest.CreateBlanks(FEA.RisElems.Count)

        Dim Title As String, Title1 As String, Title2 As String
        Dim LoadNum As String
        For ComboIndex = 0 To ComboLoads.Count - 1
            Dim Combo = ComboLoads(ComboIndex)
            If Combo.Stress Then
                Dim ActStress = New ClsActual_ISO13705_Collection
                Dim index = PrimaryLoads.Count + ComboIndex
                ' Same numbering as the limit-state path: primary loads first, then combinations,
                ' counted from 1.
                LoadNum = (index + 1).ToString
                For i = 0 To RisElems.Count - 1
                    Dim RisElem = RisElems(i)
                    Dim MemberX = FEA.Members.GetMembNum(RisElem.MembNum)
                    Dim ActStressX As New ClsActual_ISO13705
                    ' End selection is 1 for a lifting analysis and 2 otherwise.
                    Dim EndForces = If(IsLiftAnal, FEA.MemberEndForces.GetForces(MemberX.Num, 1, LoadNum, 0), FEA.MemberEndForces.GetForces(MemberX.Num, 2, LoadNum, 0))
                    With ActStressX
                        .ElBot = RisElems.ElBot(RisElem)
                        .LoadIndex = ComboIndex
                        .Shear = (EndForces.Fy ^ 2 + EndForces.Fz ^ 2) ^ 0.5
                        .Moment = (EndForces.My ^ 2 + EndForces.Mz ^ 2) ^ 0.5 / 12
                        ' Vertical keeps the sign of Fx here, so Fa = -Fx / Area.
                        .Vertical = EndForces.Fx
                        If InclMomEcc Then
                            ' IsCorroded is not a local in this routine; it comes from the
                            ' enclosing class scope.
                            Dim DistCG = RisElem.Dist_Centroid(IsCorroded) / 12
                            Dim MomEcc = -.Vertical * DistCG
                            If .Moment < 0 Then .Moment = .Moment - Math.Abs(MomEcc) Else .Moment = .Moment + Math.Abs(MomEcc)
                        End If
                        Dim Area = MemberX.Ax.SquareInches
                        Dim Sx = MemberX.S.CubicInches
                        .Fa = -.Vertical / Area
                        .Fb = .Moment * 12 / Sx

                        ' The hot or cold set is chosen per combination, so guyed runs can mix
                        ' both within one pass.
                        Dim AllowStress = Allowables(Combo.Config.IsHot)
                        Dim AllowStress1 = AllowStress(i)

                        .Allow = AllowStress1.ASD
                        ' Example: Fa = 2,000, Fb = 6,000 and ASD = 16,030 psi give Case1 ≈ 0.499.
                        .Case1 = Math.Abs(.Fa + .Fb) / AllowStress1.ASD
                        .LoadNum = Val(LoadNum)
                    End With

                    Dim WorstRatio = ActStressX.WorstRatio(ActStressX.Controlling_Case)
                    Dim ActStress_WorstOverall = ActStress_Hottest(i)
                    ' Keeps the higher-ratio result per element across combinations for the
                    ' summary table.
                    ActStress_Hottest.SetItem(Find_Worst_Act_Stress(ActStress_WorstOverall, ActStressX), i)  'Find worst overall case for summary table
                    ActStress.Add(ActStressX)

                    Dim CheckStress = New ClsWorstRisStress
                    With CheckStress
                        .ElTop.Feet.Value = RisElem.Elevation
                        .ElBot.Feet.Value = RisElems.ElBot(RisElem)
                        .LoadNum.All.Value = LoadNum
                        .LoadCase = Combo.Desc_Long
                        ' Only Case1 is checked, matching the single ratio this standard computes.
                        Select Case WorstRatio
                            Case ActStressX.Case1
                                .ControllingCase = ActStressX.Desc_Case1
                        End Select
                        .Ratio.Places3.Value = WorstRatio
                    End With

                    Dim CheckStressOverall = WorstRisStresses(i)
                    CheckStressOverall.CheckWorst(CheckStress)
                Next

                ' ASD titles use RiserType as their prefix, where the limit-state titles use the
                ' riser name.
                Title1 = If(IsLiftAnal, $"{RiserType}Lifting Stress, Lift Angle = {Config.RiserAngle} Deg", $"{RiserType}Compressive Stress, Load # {LoadNum}")
                Title2 = If(IsLiftAnal, $"{RiserType}Lifting Stresses Per ISO 13705 ASD, Load # {LoadNum}, Lift Angle = {Config.RiserAngle} Deg", $"{RiserType}COMPRESSIVE STRESSES PER ISO 13705 ASD, Load # {LoadNum}")
                Title = $"Load Combination #{LoadNum} {Combo.Desc_Long} ({Combo.Config.Description(False, False, GlobalValretroStack.StackSys.IsGap)}), FS = {Combo.SF.Places4}"

                'Output for each load case
                OutC.Add(Actual_Stress_Table_ASD(TOCLevel + 1, Title1, Title2, Title, ActStress, IsLiftAnal, False))

                Dim Press = Combo.Load_Factors.Get_Factor("Pressure")
                ' Same conditions as the limit-state path: pressure factor nonzero, pressure
                ' present in the FEA model, not lifting.
                If Press.IsNotZero And FEA.IsPressure And Not IsLiftAnal Then
                    Dim List_fa = ActStress.List_fa
                    Dim List_fb = ActStress.List_fb
                    OutCLoadCases.Add(Riser.Pressures.PressureStress(TOCLevel, RiserType, FEA, Combo, List_fa, List_fb, WorstRisStresses))
                End If
            End If
        Next

        'Final Output for Worst Load Cases
        Dim TOCEntry = $"{RiserType}Compressive Stress, Worst Case"
        Title1 = $"{RiserType} COMPRESSIVE STRESSES PER ISO 13705 ASD, Worst Case"
        Title2 = "Highest Unity ratios for each member and the load case that produces it."

        Dim Out_Result As New ClsOutput_Collection
        ' A lifting run skips both the worst-case summary and the pressure tables.
        If IsLiftAnal Then
            Out_Result.Add(OutC)
        Else
            Out_Result.Add(Actual_Stress_Table_ASD(TOCLevel, TOCEntry, Title1, Title2, ActStress_Hottest, IsLiftAnal, True))
            Out_Result.Add(OutC)
            Out_Result.Add(OutCLoadCases)
        End If

        Return New OutputResult(Out_Result.With, ActStress_Hottest.Result)
    End Function
    ''' <summary>
    ''' Builds the allowable-stress report table; unlike the limit-state table it includes the
    ''' combined stress ftot and leaves out A and Su.
    ''' </summary>
    Private Function Actual_Stress_Table_ASD(_TOCLevel As Integer, TOC_Entry As String, Title_Line1 As String, Title_Line2 As String, ActStress As ClsActual_ISO13705_Collection, LiftAnal As Boolean, WorstSummary As Boolean) As ClsOutput_Collection
        Dim ElevB As New List(Of Double)
        Dim Moment As New List(Of Double)
        Dim Vert As New List(Of Double)
        Dim Shear As New List(Of Double)
        Dim fa As New List(Of Double)
        Dim fb As New List(Of Double)
        Dim ftot As New List(Of Double)
        Dim Allow As New List(Of Double)
        Dim Case1 As New List(Of Double)
        Dim LoadNum_Worst As New List(Of Integer)

        For i = 0 To ActStress.Count - 1
            Dim ActStressX = ActStress(i)
            With ActStressX
                ElevB.Add(.ElBot)
                Shear.Add(.Shear / 1000)
                Moment.Add(.Moment / 1000)
                Vert.Add(.Vertical / 1000)
                fa.Add(.Fa / 1000)
                fb.Add(.Fb / 1000)
                ftot.Add((.Fa + .Fb) / 1000)
                Allow.Add(.Allow / 1000)
                Case1.Add(.Case1)
                ' Val turns the stored load number into an integer for the load-case column.
                If WorstSummary Then LoadNum_Worst.Add(Val(.LoadNum))
            End With
        Next

        With New Reports.Add.ClsTableData(Me, _TOCLevel, TOC_Entry, Title_Line1, Title_Line2, False, True, True)
            If LiftAnal Then .Cols.AddDouble("Elev", "", PublicUnits.Unit.Elevation.Places3, ElevB) Else .Cols.AddDouble("Bot El", "", PublicUnits.Unit.Elevation.Places3, ElevB)
            .Cols.AddDouble("Shear", "", PublicUnits.Unit.Force.Kip_KN, Shear)
            .Cols.AddDouble("Moment", "", PublicUnits.Unit.Moment.Kft_KNm, Moment)
            .Cols.AddDouble("Vert", "", PublicUnits.Unit.Force.Kip_KN, Vert)
            .Cols.AddDouble(" fa ", "", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, fa)
            .Cols.AddDouble(" fb ", "", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, fb)
            .Cols.AddDouble(" ftot ", "", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, ftot)
            .Cols.AddDouble("Allow", "Comp", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, Allow)
            .Cols.AddDouble("Case1", "", PublicUnits.Unit.Unity.Places3, Case1)
            If WorstSummary Then .Cols.AddInteger(LoadNum_Worst, "Load", "Case")
            .Notes.AddLine("fa     = Axial Stress                    | fb    = Bending Stress")
            .Notes.AddLine("ftot   = Combined Axial & Bend: fa + fb  | Case1 = Unity Ratio: ftot / Allow ")
            .Notes.AddLine("Allow  = Allowable Compressive Stress Calculated from Annex H.2")
            Return .Output(Nothing, True)
        End With
    End Function
    ''' <summary>
    ''' Returns whichever result has the higher WorstRatio, using a Clone of the new one when it
    ''' wins. Because the parameter is ByRef, the caller's variable is reassigned as well, and the
    ''' caller then stores the returned value back at the same index.
    ''' </summary>
    Private Function Find_Worst_Act_Stress(ByRef OldActStress As ClsActual_ISO13705, NewActStress As ClsActual_ISO13705) As ClsActual_ISO13705
        If NewActStress.WorstRatio > OldActStress.WorstRatio Then OldActStress = NewActStress.Clone
        Return OldActStress
    End Function
#End Region

#Region "Check Stiffening Rings"
    ''' <summary>
    ''' With at most one stiffening ring defined, every shell element is checked for whether rings
    ''' are needed at all, from R/t and a wind-moment thickness requirement. With more rings, each
    ''' ring is checked for spacing and required section modulus. The overall Result is "FAIL" if
    ''' any row fails; otherwise it is "PASS".
    ''' </summary>
    Public Overrides Function StiffeningRingStatic(TOCLevel As Integer) As OutputResult
        Dim OutC As New ClsOutput_Collection
        Dim Result = ""
        ' A count of 0 or 1 uses the element-by-element "are rings required" check instead of a
        ' ring-by-ring check.
        If RiserStiffRings.Count <= 1 Then

            Dim ElevList As New List(Of Double)
            Dim RList As New List(Of Double)
            Dim TList As New List(Of Double)
            Dim RTList As New List(Of Double)
            Dim AList As New List(Of Double)
            Dim PressST As New List(Of Double)
            Dim MomList As New List(Of Double)
            Dim TReqList As New List(Of Double)
            Dim Ratio As New List(Of Double)
            Dim CommentsList As New List(Of String)
            Dim ResultList As New List(Of String)

            ' Starts as "PASS" and only moves to "FAIL"; it never goes back.
            Result = "PASS"
            For i = 0 To RisElems.Count - 1
                Dim RisElem = RisElems(i)
                Dim Elev = RisElem.Elevation + GlobalVars.RefElevs.Elev_Adj
                Dim OD = RisElem.OD * 12
                Dim t = RisElem.Thick(Config.Corroded)
                Dim E = RisElem.E(Config.IsHot)
                Dim Fy = RisElem.Fy(Config.IsHot)

                Dim R = OD / 2
                Dim RT = R / t
                Dim A = RT / 160
                ' Wind pressure is looked up by element index, so WindPress must follow RisElems
                ' order.
                Dim Press = WindPress(i)
                PressST.Add(Press)
                ' The diameter is converted to feet here; e.g. 30 psf and OD 60 in (d = 5 ft) give
                ' M = 0.08 × 30 × 25 = 60.
                Dim Moment = 0.08 * Press * (OD / 12) ^ 2
                MomList.Add(Moment)
                ' Example: M = 60 and Fy = 36,000 give treqd = √(300/32,400) ≈ 0.096 in, a ratio
                ' of 0.385 against t = 0.25 in.
                Dim treqd = (5 * Moment / (0.9 * Fy)) ^ 0.5
                TReqList.Add(treqd)
                Dim ratio_ = treqd / t
                Ratio.Add(ratio_)

                Dim ResultX As Object
                ' R/t at or below 160 passes without the thickness test; e.g. R = 60 in, t = 0.3
                ' in gives R/t = 200, so treqd/t decides.
                If RT <= 160 Then
                    CommentsList.Add("R/t <= 160")
                    ResultX = "PASS"
                Else
                    If ratio_ <= 1 Then
                        CommentsList.Add("t>(5*M/(.9*Fy))^0.5")
                        ResultX = "PASS"
                    Else
                        CommentsList.Add("t<=(5*M/(.9*Fy))^0.5")
                        ResultX = "FAIL"
                        ' One failing element marks the whole check as failed.
                        Result = "FAIL"
                    End If
                End If

                ElevList.Add(Elev)
                RList.Add(R)
                TList.Add(t)
                RTList.Add(RT)
                AList.Add(A)
                ResultList.Add(ResultX)
            Next

            With New Reports.Add.ClsTableData(Me, TOCLevel, $"{RiserName}Stiffening Ring Analysis Static", $"{RiserName}Check Stiffening Rings per ISO 13705 Para 13.4.9", "If R/t <= 160 OR t <= (5*M / (5*Fy))^0.5 then Rings not required", False, True, True)
                .Cols.AddDouble("Elev", "", PublicUnits.Unit.Elevation.Places3, ElevList)
                .Cols.AddDouble("R", "", PublicUnits.Unit.Length.In_mm, RList)
                .Cols.AddDouble("t", "", PublicUnits.Unit.Length.In_mm, TList)
                .Cols.AddDouble("R/t", "", PublicUnits.Unit.None.Places1, RTList)
                .Cols.AddDouble("Press", "", PublicUnits.Unit.WindPress.Psf_KPa, PressST)
                .Cols.AddDouble("M", "", PublicUnits.Unit.Moment.LbInPerIn_Nmperm, MomList)
                .Cols.AddDouble("treqd", "", PublicUnits.Unit.Length.In_mm, TReqList)
                .Cols.AddDouble("Ratio", "treqd/t", PublicUnits.Unit.Unity.Places3, Ratio)
                .Cols.AddResults(ResultList, "Result", "")
                .Cols.AddStrings(CommentsList, "Comments", "", HorizontalAlignment.Left)
                .Notes.AddLine("R     = Radius of Stack            d    =  Outer Diameter: 2 * R")
                .Notes.AddLine("t     = Thickness of stack         R/t  =  Ratio to determine if rings required")
                .Notes.AddLine("Ratio = Wind Pressure              M    = Max Moment (CICIND 10 Eqn 7.44): 0.08*Press*d^2")
                .Notes.AddLine("treqd = Reqd Thk for no rings:  [5*M / (9*Fy)]^0.5   {Para 13.4.9}")
                OutC.Add(.Output(Nothing, True))
            End With
            ' The closing sentence follows the overall Result, green for pass and red for fail.
            If Result = "PASS" Then OutC.AddLine("All checks passed, no stiffening rings are required on the stack.", Colors.Green, HorizontalAlignment.Center, 12, General.HTMLFontStyle.Regular) Else OutC.AddLine("All checks did NOT pass, therefore the stack requires stiffening at one or more locations.", Colors.Red, HorizontalAlignment.Center, 12, General.HTMLFontStyle.Regular)
            OutC.AddBlank()
        Else
            Dim StiffList As New List(Of Object)
            Dim ElevsList As New List(Of Object)
            Dim dList As New List(Of Object)
            Dim ThkList As New List(Of Object)
            Dim WindPressList As New List(Of Object)
            Dim HsList As New List(Of Object)
            Dim Hs_D_List As New List(Of Object)
            Dim WindMList As New List(Of Object)
            Dim ZReqdList As New List(Of Object)
            Dim SrResultList As New List(Of String)
            Dim ActualZList As New List(Of Object)
            Dim RatioList As New List(Of Object)
            Dim SrNumList_ As New List(Of Integer)

            If RiserStiffRings.Count = 0 Then Return Nothing
            Result = "PASS"
            For i = 0 To RiserStiffRings.Count - 1
                Dim RingNum = i + 1
                SrNumList_.Add(RingNum)
                Dim Ring = RiserStiffRings(i)
                Dim Elev_SR = Ring.Elevation
                ' The ring's elevation picks both the shell element that supplies OD, t and Fy and
                ' the index used for wind pressure.
                Dim RisElem = RisElems.FindElem(Elev_SR)
                Dim Elev_Index = RisElems.FindElevIndex(Elev_SR)
                Dim Fy = RisElem.Fy(Config.IsHot)
                With Ring
                    ' Ring elevations are shown with the riser collection's elevation adjustment.
                    ElevsList.Add(.Elevation + RisElems.Elev_Adj)
                    StiffList.Add(.Stiff_Ring_ID)
                    Dim OD = RisElem.OD * 12
                    dList.Add(OD)
                    Dim t = RisElem.Thick(Config.Corroded)
                    ThkList.Add(t)
                    Dim WindPressX = WindPress(Elev_Index)
                    WindPressList.Add(WindPressX)
                    Dim WindMoment = 0.08 * WindPressX * (OD / 12) ^ 2
                    WindMList.Add(WindMoment)

                    ' Hs is kept in feet, as the Ft_m column unit shows.
                    Dim Hs = .Stiffener_Spacing
                    HsList.Add(Hs)

                    ' Both terms are in feet; e.g. Hs = 12 ft and d = 5 ft give 2.4, inside the
                    ' accepted range of 1 to just under 3.
                    Dim Hs_D = Hs / (OD / 12)
                    Hs_D_List.Add(Hs_D)
                    ' A ratio of exactly 3 fails, while exactly 1 passes.
                    Dim SpacingResult = If(Hs_D >= 1 And Hs_D < 3, "PASS", "FAIL")
                    SrResultList.Add(SpacingResult)
                    If SpacingResult = "FAIL" Then Result = "FAIL"

                    'Calculate Required Section Modulus (See Para 13.4.9 of ISO 13705)
                    Dim ReqdZ = Hs * 12 * WindMoment / (0.6 * Fy)
                    ZReqdList.Add(ReqdZ)

                    'Calculate Actual Section Modulus (See Para 13.4.9 of ISO 13705)
                    Dim Sy = .SectProp(False).Comb_Sy
                    ActualZList.Add(Sy)

                    Dim Ratio = ReqdZ / Sy
                    RatioList.Add(Ratio)
                    ' A section-modulus failure changes only the overall Result; the per-row
                    ' Result column reports spacing alone.
                    If Ratio > 1 Then Result = "FAIL"
                End With
            Next

            With New Reports.Add.ClsTableData(Me, TOCLevel, $"{RiserName}Stiffening Rings Static per ISO 13705 Code", $"{RiserName}Stiffening Ring check per ISO 13705 Para 13.4.9", "", False, True, True)
                .Cols.AddInteger(SrNumList_, "Num", "")
                .Cols.AddCol("Stiff", "Ring", PublicUnits.Unit.String, 1, 0, StiffList)
                .Cols.AddCol("Elev", "", PublicUnits.Unit.Elevation.Places3, 2, 1, ElevsList)
                .Cols.AddCol("d", "", PublicUnits.Unit.Length.In_mm, 2, 1, dList)
                .Cols.AddCol("Press", "", PublicUnits.Unit.WindPress.Psf_KPa, 2, 1, WindPressList)
                .Cols.AddCol("Hs", "", PublicUnits.Unit.Length.Ft_m_3places, 2, 1, HsList)
                .Cols.AddCol("Hs/d", "", PublicUnits.Unit.None.Places2, 2, 1, Hs_D_List)
                .Cols.AddResults(SrResultList, "Result", "Spacing")
                .Cols.AddCol("M", "", PublicUnits.Unit.Moment.LbInPerIn_Nmperm, 2, 1, WindMList)
                .Cols.AddCol("Zreqd", "", PublicUnits.Unit.Volume.In_Cm, 2, 1, ZReqdList)
                .Cols.AddCol("Zact", "", PublicUnits.Unit.Volume.In_Cm, 2, 1, ActualZList)
                .Cols.AddCol("Ratio", "Zreqd/Zact", PublicUnits.Unit.Unity.Places3, 1, 1, RatioList)
                .Notes.AddLine("Hs    = Sum Of 1/2 Of Distances On Each side Of Stiffening Ring")
                .Notes.AddLine("d     = Outer Diameter of Stack")
                .Notes.AddLine("Result= The spacing is acceptable if 1 <= Hs/d <3")
                .Notes.AddLine("Press = Wind pressure acting at stiffening ring")
                .Notes.AddLine("M     = Max Moment (no eqn provided so use CICIND 10 Eqn 7.44): 0.08 * Press * d^2")
                .Notes.AddLine("Zreqd = Required Section Modulus:  Hs*M / (0.6 * Fy)  {Para 13.4.9}")
                .Notes.AddLine("Zact  = Actual section modulus provided by ring")
                .Notes.AddLine("The stiffener is acceptable if it meets the spacing and section modulus requirements")
                OutC.Add(.Output(Nothing, True))
            End With
        End If
        ' Both branches return the table output together with the overall "PASS" or "FAIL" text.
        Return New OutputResult(OutC, Result)
    End Function
#End Region

#Region "Load Factors and Combinations"
    ''' <summary>
    ''' Fills Combos with the default wind and seismic combinations for this standard and writes
    ''' explanatory text into Combos.Description. The wind class (ASCE 7-05 or 7-10) follows whether
    ''' the chosen wind criterion is ASD, and True is passed for the allowable-stress basis, False
    ''' for limit-state. Convert marks cases where the load basis and the stress basis differ, and
    ''' leads to the disclaimer at the end.
    ''' </summary>
    Public Sub StdLoadCombinations(ByRef Combos As ClsLoadCombo_Collection, IsGuyed As Boolean, IsHot As Boolean) Implements IStressStandard.StdLoadCombinations
        Dim LFactors As New ClsLoadFac_Collection
        Dim Convert As Boolean = False
        ' Marks the set as ASD and automatically generated before any combinations are added.
        Combos.ASD = True
        Combos.Automatic = True

        Combos.Description.Add("Wind Combinations:")
        Dim Fac1 As Double
        ' An ASD wind criterion uses the ASCE 7-05 combinations; any other wind basis uses ASCE
        ' 7-10.
        If Codes.WindConversion.ASD Then
            Dim Wind = New ClsWind_ASCE705
            If Method = "Allowable Stress" Then
                Fac1 = 1
                ' True requests ASD combinations, matching the allowable-stress basis, so no
                ' conversion is flagged.
                Wind.StdWindCombinations(Combos, True, Fac1, IsGuyed)
                Combos.Description.Add("  The stress criteria is ISO 13705 (ASD) and a wind criteria was selected which is")
                Combos.Description.Add("  also based upon ASD.  The load combinations are therefore adopted using the")
                Combos.Description.Add("  ASCE 7-05 ASD load combinations with a stress factor = " & Fac1.ToString)
            Else
                Fac1 = 1
                Wind.StdWindCombinations(Combos, False, Fac1, IsGuyed)

                Combos.Description.Add("  The stress criteria is ISO 13705 (Limit State) and a wind criteria was selected ")
                Combos.Description.Add("  which is based upon ASD.  The load combinations are therefore based upon ")
                Combos.Description.Add("  ASCE 7-05 strength load combinations with a stress factor = " & Fac1.ToString)
                ' ASD wind with limit-state stresses is a basis mismatch and sets Convert.
                Convert = True
            End If
        Else
            Dim Wind = New ClsWind_ASCE710
            If Method = "Allowable Stress" Then
                Fac1 = 1
                Wind.StdWindCombinations(Combos, True, Fac1, IsGuyed)
                Combos.Description.Add("  The stress criteria is ISO 13705 (ASD) and a wind criteria was selected which is")
                Combos.Description.Add("  based upon Ultimate loads.  The load combinations are therefore adopted using the")
                Combos.Description.Add("  ASCE 7-10 ASD load combinations with a stress factor = " & Fac1.ToString)
                ' Ultimate wind with allowable-stress checks is the other mismatch and also sets
                ' Convert.
                Convert = True
            Else
                Fac1 = 1
                Wind.StdWindCombinations(Combos, False, Fac1, IsGuyed)
                Combos.Description.Add("  The stress criteria is ISO 13705 (Limit States) and a wind criteria was selected which is")
                Combos.Description.Add("  also based upon Ultimate loads.  The load combinations are therefore adopted using the")
                Combos.Description.Add("  ASCE 7-10 Strength load combinations with a stress factor = " & Fac1.ToString)
            End If
        End If

        ' Seismic combinations are added only when a seismic code other than "Code_Seismic_None"
        ' is selected.
        If Codes.Code_Seismic <> "Code_Seismic_None" Then
            Combos.Description.Add("")
            Combos.Description.Add("Seismic Combinations:")
            ' An "ASD" seismic basis builds its own two combinations here; any other basis is
            ' passed to the ASCE 7-10 seismic routine.
            Select Case Codes.SeismicDescriptions.Basis
                Case "ASD"
                    Dim Fac2 As Single
                    If Method = "Allowable Stress" Then
                        Fac1 = 1
                        Fac2 = 1
                        Combos.Description.Add("  The stress criteria is ISO 13705 (ASD) and a seismic criteria was selected which is")
                        Combos.Description.Add("  also based upon ASD.  The load combinations are therefore adopted using the")
                        Combos.Description.Add("  load factors of 1 with a stress factor = " & Fac1.ToString)
                    Else
                        Fac1 = 1
                        ' On the limit-state basis an ASD seismic load is scaled by 1.5, giving
                        ' combination names such as "D+1.5*E".
                        Fac2 = 1.5
                        Combos.Description.Add("  The stress criteria is ISO 13705 (Limit State) and a seismic criteria was selected ")
                        Combos.Description.Add("  which is based upon ASD.  Since ultimate loads are generally 1.5 times higher than")
                        Combos.Description.Add("  ASD loads, the seismic load factor is taken to be 1.5.  The stress factor = " & Fac1.ToString)
                        Convert = True
                    End If
                    ' Factors are cleared once and then built up: dead plus seismic, then live is
                    ' added on top for the second combination.
                    LFactors.Clear()
                    LFactors.AddDead(1)
                    LFactors.AddSeismic(Fac2)
                    ' A clone of the factors at this point is passed, before live load is added on
                    ' the next line.
                    Combos.AddGuyorSelf("D+" & Fac2.ToString & "*E", True, True, Fac1, LFactors.Clone, IsGuyed)
                    LFactors.AddLive(1)
                    Combos.AddGuyorSelf("D+L+" & Fac2.ToString & "*E", True, True, Fac1, LFactors.Clone, IsGuyed)
                Case Else
                    ' The ASCE 7-10 wind class also supplies the seismic combinations for non-ASD
                    ' bases.
                    Dim Wind = New ClsWind_ASCE710
                    If Method = "Allowable Stress" Then
                        Fac1 = 1
                        Combos.Description.Add("  The stress criteria is ISO 13705 (ASD) and a seismic criteria was selected which is")
                        Combos.Description.Add("  based upon Ultimate loads.  The load combinations are therefore adopted using the")
                        Combos.Description.Add("  ASCE 7-10 ASD load combinations with a stress factor = " & Fac1.ToString)
                        Wind.StdSeismicCombinations(Combos, True, Fac1, IsGuyed)
                        Convert = True
                    Else
                        Fac1 = 1
                        Combos.Description.Add("  The stress criteria is ISO 13705 (Limit States) and a seismic criteria was selected which is")
                        Combos.Description.Add("  also based upon Ultimate loads.  The load combinations are therefore adopted using the")
                        Combos.Description.Add("  ASCE 7-10 Strength load combinations with a stress factor = " & Fac1.ToString)
                        Wind.StdSeismicCombinations(Combos, False, Fac1, IsGuyed)
                    End If
            End Select
        End If

        ' Adds the disclaimer when any branch above set Convert.
        If Convert Then Combos.AddDisclaimer()
    End Sub
#End Region

End Class

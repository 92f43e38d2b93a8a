Imports ZalsaDex.PublicUnits

''' <summary>British Standard BS 4076: Stresses per 1989 Specification'</summary>
<Serializable>
Public Class ClsStress_BS4076
    Inherits StressBase
    Implements IStressStandard

#Region "US Units only"
#Region " Properties "
    ''' <summary>Title to identify output  ... intended to be set by the user</summary>
    Public Property Title As String = "Standard: BS 4076"
    Public Property TitleUI As New UIEntry(Me, "Title", PublicConst.UITypes.Title, Unit.String, Title, "British Standard BS 4076: 1989 'Specification for Steel Chimneys'") With {.Description = Title}

    Private Property AllowablesHot As New ClsAllow_Indian_Collection 'Allowable Stress, varies with Radius/tk, Diam/tk, and Yield Stress
    Private Property AllowablesCold As New ClsAllow_Indian_Collection 'Allowable Stress, varies with Radius/tk, Diam/tk, and Yield Stress

    ''' <summary>
    ''' IsHot picks which collection is read or replaced, so hot and cold allowables never share
    ''' storage.
    ''' </summary>
    Private Property Allowables(ByVal IsHot As Boolean) As ClsAllow_Indian_Collection
        Get
            If IsHot Then Return AllowablesHot Else Return AllowablesCold
        End Get
        Set(ByVal value As ClsAllow_Indian_Collection)
            If IsHot Then AllowablesHot = value Else AllowablesCold = value
        End Set
    End Property

#End Region
#Region " Methods "

    Public Sub New()
        MyBase.New
        ' Moment from the shell's centroid offset is included by default. Validate warns when it
        ' is turned off.
        Me.InclMomEcc.Value = True    'Generally Checked as True
        Code_Stress = "BS4076" 'Select Allowable Stress

        Header = "Stress BS 4076" 'Displayed only as a cue to the user'

    End Sub
    Public Overrides Sub Validate() 'Generate Messages
        ClearErrorsAll()
        If Not InclMomEcc Then AddWarning(NameOf(InclMomEcc), "It is recommended that this option be checked.", "")
    End Sub
    ''' <summary> Returns a list of properties that need to be entered'</summary>
    Public Overrides ReadOnly Property UIEntries() As IEnumerable(Of IEntry)
        Get
            ' This order is the order the entries are shown to the user.
            Return New IEntry() {TitleUI, InclMomEcc, IsDetailedOutput}
        End Get
    End Property

#End Region
#Region "File I/O"
    ''' <summary>
    ''' Allowables are cloned through null-conditional calls, so a Nothing collection stays Nothing
    ''' in the copy.
    ''' </summary>
    Public Function Clone() As ClsStress_BS4076
        Dim TempObj As New ClsStress_BS4076 With {
            .Title = Me.Title,
            .AllowablesHot = Me.AllowablesHot?.Clone(),
            .AllowablesCold = Me.AllowablesCold?.Clone()
        }
        CloneBase(TempObj.With)
        Return TempObj.With
    End Function

    ''' <summary> Update Lists of Materials, Codes, Databases when new items are added. </summary>
    Public Overrides Sub FileIO(ByVal prefix As String) Implements IStressStandard.FileIO
        FileIOStressBase(prefix)
    End Sub

#End Region
#Region " Calcs "

    'Note that for BS 4076 this stresses will plug the Indian Vessels allowable Stresses to get the Max Longitudinal Tension
    Public Overrides Function AllowableStresses(ByVal TOCLevel As Integer) As ClsOutput_Collection
        Dim col As New ClsOutput_Collection
        ' Two passes run only when the stack has guys: pass 0 is hot and pass 1 is cold. An
        ' unguyed stack gets only the pass-0 allowables.
        For Iscold As Integer = 0 To If(RiserSelected.GuySys.NumGuys() > 0, 1, 0)      'Cycle Through Various Temperatures
            ' Lift analysis always uses cold properties, even on pass 0.
            Dim IsHot As Boolean = Not IsLiftAnal AndAlso Iscold = 0

            If IsHot Then AllowablesHot.Clear() Else AllowablesCold.Clear()

            col.AddHdr(TOCLevel, $"{RiserName}Allowable Stress per BS 4076 " & IsHot.ToString_IsHot(),
                       $"{RiserName}Allowable Stress Summary per BS 4076 : 1989 " & IsHot.ToString_IsHot(),
                       "Ref BS 4076 : 1989 'Specification for Steel Chimneys' Para 4.3.3", "NEUTRAL", System.Windows.HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)

            ' Entries are added in RisElems order, so ActualStresses can fetch each element's
            ' allowable by the same index.
            With Allowables(IsHot)         'Reference to either hot or cold allowable collection
                .Clear()        'Clear Allowables listing

                Dim Elevs = New List(Of Double), HtRatios As New List(Of Double), DTRatios As New List(Of Double)
                Dim dA = New List(Of Double), dB = New List(Of Double), Fy = New List(Of Double), dAllow = New List(Of Double), dS = New List(Of Double), dD = New List(Of Double), dT = New List(Of Double)   'Populate Arrays

                For RisIter As Integer = 0 To RisElems.Count - 1           'Cycle through each Riser Component
                    Dim RisElem As ClsRisElem = RisElems(RisIter)
                    ' The factor 0.304801 converts feet to metres throughout this class.
                    Dim Element As Double = RisElems.ElBot(RisElem) * 0.304801           'Element Elevation
                    Dim DiamNom As Double = RisElem.OD * 0.304801           'Diameter in Meters
                    ' Inches to metres. The corroded thickness is used when the configuration is
                    ' corroded.
                    Dim tKorServ As Double = RisElem.Thick(Config.Corroded) * 25.4 / 1000       'thickness to be Used in Longitudinal direction
                    ' Fyield is in kPa here. It is divided by 1000 to give MPa for the table.
                    Dim Fyield As Double = RisElem.Fy(IsHot) * Unit.Stress.Psi_KPa.Metric_Per_English          'Yield Stress for this member at Correct Operating Temp, Convert to KPa
                    Dim Hseff As Double = RisElem.Leff * 0.304801                   'Unbraced Length is Leff

                    Dim NewAllowable As New ClsAllow_Indian
                    With NewAllowable
                        .T = tKorServ
                        ' Mean diameter is OD minus t. Example: OD 2.000 m with t 0.010 m gives D
                        ' 1.990 m.
                        .D = DiamNom - .T
                        'ALL Variables dependent on DTRatio except A and B are DEPENDENT on Diameter of Stack.

                        If Hseff / .D < 21 Then   'Code Statement
                            .A = 1.0
                        Else        'SAME EQUATION as for AISC Box but different multiplication Factor (instead of 26 use 21)
                            ' Example: he/D = 30 gives 0.019*30 = 0.57; 0.57^2 = 0.3249; 0.84 +
                            ' 0.3249 = 1.1649; A = 0.858.
                            .A = 1 / (0.84 + (0.019 * Hseff / .D) ^ 2)
                        End If

                        If .D / .T < 130 Then    'Code Statement
                            .B = 1.0
                        Else        'ANOTHER Variant of the AISC classical box equation in Metric and Degree Mode
                            ' Example: D/t = 200, so t/D = 0.005. Then 270*0.005 = 1.35 and 1 -
                            ' 67*0.005 = 0.665, giving B = 0.898.
                            .B = 270 * (.T / .D) * (1 - 67 * (.T / .D)) 'Coefficient for Circular Cross Sections
                        End If

                        ' Allow is in kPa. Example: Fy = 275000 kPa with A = B = 1 gives 137500
                        ' kPa, shown as 137.5 MPa.
                        .Allow = 0.5 * Fyield * .A * .B         'Tension Allowable Not Critical on Circular VesselsThis Is the Longitudinal Tension Only
                    End With    'Assign Array value at that element
                    Elevs.Add(Element + RefElevs.Elev_Adj * PublicUnits.m_per_ft)
                    HtRatios.Add(Hseff / NewAllowable.D)
                    DTRatios.Add(NewAllowable.D / NewAllowable.T)
                    dA.Add(NewAllowable.A)
                    dB.Add(NewAllowable.B)
                    Fy.Add(Fyield / 1000)
                    dAllow.Add(NewAllowable.Allow / 1000)
                    dS.Add(Hseff)
                    dD.Add(NewAllowable.D)
                    dT.Add(NewAllowable.T)
                    .Add(NewAllowable)
                Next

                ' Elev and Allow are each added twice with different output units, so both unit
                ' systems appear side by side.
                With New Reports.Add.ClsTableData(Me, TOCLevel, $"{RiserName}Allowable Stress per BS 4076", $"{RiserName}Allowable Stress per BS 4076", "", False, False, True)
                    .Cols.AddDouble("Elev", "", Unit.Elevation.Places3, Elevs, "METRIC", GlobalVars.UnitsGlobal)
                    .Cols.AddDouble("Elev", "", Unit.Elevation.Places3, Elevs, "METRIC", "ENGLISH")
                    .Cols.AddDouble("he", "", Unit.Elevation.Places3, dS, "METRIC", GlobalVars.UnitsGlobal)
                    .Cols.AddDouble("D", "", Unit.Length.Ft_m_3places, dD, "METRIC", GlobalVars.UnitsGlobal)
                    .Cols.AddDouble("t", "", Unit.Length.Ft_m_3places, dT, "METRIC", GlobalVars.UnitsGlobal)
                    .Cols.AddDouble("he/D", "", Unit.None.Places2, HtRatios, "METRIC", GlobalVars.UnitsGlobal)
                    .Cols.AddDouble("D/t", "", Unit.None.Places2, DTRatios, "METRIC", GlobalVars.UnitsGlobal)
                    .Cols.AddDouble("Fy", "", Unit.Stress.Ksi_Mpa.Places2, Fy, "METRIC", GlobalVars.UnitsGlobal)
                    .Cols.AddDouble("A", "", Unit.None.Places3, dA, "METRIC", GlobalVars.UnitsGlobal)
                    .Cols.AddDouble("B", "", Unit.None.Places3, dB, "METRIC", GlobalVars.UnitsGlobal)
                    .Cols.AddDouble("Allow", "Comp", Unit.Stress.Ksi_Mpa.Places2, dAllow, "METRIC", "ENGLISH")
                    .Cols.AddDouble("Allow", "Comp", Unit.Stress.Ksi_Mpa.Places2, dAllow, "METRIC", "METRIC")
                    .Notes.AddLine("")
                    .Notes.AddLine("D     = Mean Diameter (Corroded)      t     = Corroded Thickness of Stack Shell")
                    .Notes.AddLine("he    = Effective Ht for Buckling     Fyld  = Yield stress of Stack")
                    .Notes.AddLine("A     = 1 / [0.84 + (0.019*he/D)^2]   {he/D > 21}  -OR-  1 {he/D <= 21} ")
                    .Notes.AddLine("B     = 270 *(t/D) *(1-67*(t/D))      {D/t > 130}  -OR-  1 {D/t <= 130} ")
                    .Notes.AddLine("Allow = Allowable Compressive stress  (Para 4.3.3): 0.5 * Fyld * A * B")
                    col.Add(.Output(Nothing, True))
                End With
            End With
        Next Iscold 'Temperature
        Return col
    End Function

    ''' <summary>
    ''' The new result replaces the stored one only when its worst ratio is strictly higher, so ties
    ''' keep the earlier combination. The replacement is a clone, so later edits to the new result
    ''' do not reach the worst-case collection.
    ''' </summary>
    Private Function Find_Worst_Act_Stress(ByRef OldActStress As ClsActual_Indian, ByVal NewActStress As ClsActual_Indian) As ClsActual_Indian
        Dim OldRatio As Double = OldActStress.WorstRatio()
        Dim NewRatio As Double = NewActStress.WorstRatio()
        If NewRatio > OldRatio Then OldActStress = NewActStress.Clone()
        Return OldActStress
    End Function

    ''' <summary>Compressive Stresses BS 4076</summary>
    ''' <param name="TOCLevel">Level of TOC entry</param>
    Public Overrides Function ActualStresses(ByVal TOCLevel As Integer) As OutputResult
        Dim col As New ClsOutput_Collection 'Only displays on LOADS SHEET, used for PRESSURE STRESSES
        Dim colPressure As New ClsOutput_Collection 'Dispays only for PRESSURE SHEET

        ' L multiplies the allowable stress and never the applied stress.
        Dim L As Double ' Factor of Safety

        ' One blank entry is made per element so SetItem can replace entries by index during the
        ' combination loop.
        Dim ActWorstStress As New ClsActual_Indian_Collection    'This is Actual Stress Collection Classic Calculations, Worst Condition Only. Report Only these conditions
        ActWorstStress.CreateBlanks(RisElems.Count)
        Dim CorIsTrue As Boolean = Config.Corroded

        For LoadIter As Integer = 0 To ComboLoads.Count - 1
            Dim LComb As ClsLoadCombo = ComboLoads.Item(LoadIter)

            If LComb.Stress Then       'Only Display this Load in the Report, if Stress Check is requested
                'Determine the Factor of Safety (SF) for the Load Combination...The load case takes precedence. Assume Safe Default
                L = LComb.SF.Places4
                ' A zero SF on the combination is replaced by 1.5 when the combinations are ASD,
                ' otherwise by 1.
                If L.IsZero(0.0001) Then L = If(ComboLoads.ASD, 1.5, 1)

                Dim ActStress As New ClsActual_Indian_Collection        'Inside Combination Load Loop, New Collection each time
                ' Combination results come after the primary loads. The +1 makes the string
                ' 1-based so it matches the column number passed to GetForces.
                Dim LoadNum As Integer = PrimaryLoads.Count + LoadIter 'This will be a number greater than Primary Loads Count
                Dim LoadNumS As String = (LoadNum + 1).ToString 'This corresponds to the Col Number in the LoadCombination Sheet
                For RisIter As Integer = 0 To RisElems.Count - 1        'Cycle Through Each Riser Element
                    Dim aX As ClsRisElem = RisElems(RisIter)                 'Working Riser Element
                    Dim TopEl As Double = aX.Elevation                       'Elevation at Top of current component
                    Dim BotEl As Double = RisElems.ElBot(aX)                 'Elevation at Bottom of Current Component
                    Dim RisMemb As ClsMemb = FEA.Members.GetMembNum(aX.MembNum) 'Get reference to member  in FEM
                    Dim ActResultSingleElem As New ClsActual_Indian     'Working Actual Stress at Current Element Level, Set up object
                    Dim FEMForce As Object    'Reference to On Screen Display Combined Forces on member
                    If IsLiftAnal Then
                        FEMForce = FEA.MemberEndForces.GetForces(RisMemb.Num, 2, LoadNumS, 0) 'Get Combination Forces
                    Else
                        FEMForce = FEA.MemberEndForces.GetForces(RisMemb.Num, 1, LoadNumS, 0) 'Get Combination Forces
                    End If
                    With ActResultSingleElem           'Populate Actual Stresses at a single point given the load
                        .ElBot = BotEl  'This is the point on which the Effective Length Stress is located
                        .LoadIndex = LComb.Number
                        ' Shear is the resultant of the two transverse forces, converted from lb
                        ' to N. Example: Fy = 3 lb and Fz = 4 lb give 5 lb, or 22.24 N.
                        .Shear = (FEMForce.Fy ^ 2 + FEMForce.Fz ^ 2) ^ 0.5 * 4.44823 '4.448 for Conversion of Force from Lb to Newtons
                        ' Moment is the resultant of the two bending moments, converted from lb-in
                        ' to N·m: 1 lb-in = 4.44823*0.304801/12 = 0.113 N·m.
                        .Moment = (FEMForce.My ^ 2 + FEMForce.Mz ^ 2) ^ 0.5 * 4.44823 * 0.304801 / 12
                        .Vertical = FEMForce.Fx * 4.44823

                        If InclMomEcc Then
                            ' Eccentricity is converted from inches to metres.
                            Dim dEcc As Double = aX.Dist_Centroid(CorIsTrue) / 12 * 0.304801
                            Dim TempMom = .Vertical * dEcc

                            ' The eccentric moment is always added as a magnitude. It can only
                            ' increase the absolute moment, whatever the sign of the vertical
                            ' load.
                            If ActResultSingleElem.Moment < 0 Then
                                ActResultSingleElem.Moment -= Math.Abs(TempMom)
                            Else
                                ActResultSingleElem.Moment += Math.Abs(TempMom)
                            End If
                        End If
                        Dim dA As Double = RisMemb.Ax.SquareMeters
                        Dim dS As Double = RisMemb.S.CubicMeters
                        ' Fa and Fb are in Pa because force is in N, area is in m² and modulus is
                        ' in m³.
                        .Fa = .Vertical / dA     'Compressive Stress Axial
                        .Fb = .Moment / dS       'Compressive Stress Flexural
                        ' The combination's temperature picks the hot or cold allowables. That
                        ' collection must already have been filled by AllowableStresses, with one
                        ' entry per element at the same index.
                        Dim Allows = Allowables(LComb.Config.IsHot)
                        Dim Allow As ClsAllow_Indian = Allows.Item(RisIter)  'Reference to Allowable Stresses at Current Item
                        ' The kPa allowable times 1000 gives Pa, which matches Fa and Fb. The
                        ' factor L then raises it for this combination.
                        .Allow = Allow.Allow * 1000 * L 'Increased by Load Factors
                        ' The sign of the combined stress is dropped. Example: Fa = 20 MPa, Fb =
                        ' 60 MPa and Allow = 150 MPa give Case1 = 0.533.
                        ActResultSingleElem.Case1 = Math.Abs(ActResultSingleElem.Fa + ActResultSingleElem.Fb) / .Allow
                    End With

                    Dim MaxRatio As Double = ActResultSingleElem.WorstRatio(ActResultSingleElem.Controlling_Case)   'This is only the longitudial, others may govern

                    ' The per-element worst case is carried across all stress-checked
                    ' combinations. It feeds the worst-case table and the returned result.
                    Dim WorstStressOnOffThisElem = ActWorstStress(RisIter)
                    ActWorstStress.SetItem(Find_Worst_Act_Stress(WorstStressOnOffThisElem, ActResultSingleElem), RisIter)
                    ActStress.Add(ActResultSingleElem)       'Add Solution for this Element at load point
                    Dim NewActLoc As New ClsWorstRisStress
                    With NewActLoc
                        .ElTop.Feet.Value = TopEl
                        .ElBot.Feet.Value = BotEl
                        .LoadNum.All.Value = LoadNumS
                        .LoadCase = LComb.Desc_Long
                        Select Case MaxRatio
                            Case ActResultSingleElem.Case1
                                .ControllingCase = ActResultSingleElem.Desc_Case1
                            Case ActResultSingleElem.Case2
                                .ControllingCase = ActResultSingleElem.Desc_Case2
                        End Select
                        .Ratio.Places3.Value = MaxRatio
                    End With        'Populates a new Worst stress and compares to others at same elevation
                    ' Each elevation keeps its own worst entry, keyed by element index.
                    WorstRisStresses(RisIter).CheckWorst(NewActLoc)
                Next RisIter

                'Add the Stress for this Specific Load
                Dim Title1 As String = If(IsLiftAnal, $"{RiserName}Lifting Stress, Lift Angle = {Config.RiserAngle} Deg", $"{RiserName}Compressive Stress, Load # {LoadNumS}")
                Dim Title2 As String = If(IsLiftAnal, $"{RiserName}Compressive Stress per BS 4076, Load # {LoadNumS}, Lift Angle = {Config.RiserAngle} Deg", $"{RiserName}Compressive Stress per BS 4076, Load # {LoadNumS}")
                Dim TOC As String = $"Load Combination #{LoadNumS} {LComb.Desc_Long} ({LComb.Config.Description(False, False, GlobalValretroStack.StackSys.IsGap())}), FS = {LComb.SF.Places4}"
                col.Add(Actual_Stress_Table(TOCLevel + 1, Title1, Title2, TOC, ActStress, IsLiftAnal))

                ' The pressure table is built only when this combination has a non-zero pressure
                ' factor, the model has pressure and this is not a lift analysis.
                If LComb.Load_Factors.Get_Factor("Pressure").IsNotZero And FEA.IsPressure And Not IsLiftAnal Then       'Pressure Stress
                    ' Stresses are in Pa; dividing by 1000 gives kPa before English_Per_Metric is
                    ' applied.
                    Dim Elevs As List(Of Double) = ValretroFunctions.List_Factor(ActStress.List_fa, Unit.Stress.Psi_KPa.English_Per_Metric / 1000)
                    Dim Fys As List(Of Double) = ValretroFunctions.List_Factor(ActStress.List_fb, Unit.Stress.Psi_KPa.English_Per_Metric / 1000)
                    colPressure.Add(Riser.Pressures.PressureStress(TOCLevel + 1, RiserType, FEA, LComb, Elevs, Fys, WorstRisStresses))
                End If
            End If
        Next 'Each Load

        Dim Title As String = $"{RiserName}Compressive Stress, Worst Case"
        Dim TitleWorst As String = $"{RiserName}Compressive Stresses per BS 4076, Worst Case"
        Dim TitleEnd As String = "Highest Unity ratios For Each member And the load Case that produces it."
        Dim Collect = New ClsOutput_Collection
        ' A lift analysis reports only the per-combination tables, with no worst-case or pressure
        ' tables.
        If IsLiftAnal Then
            Collect.Add(col)
        Else
            Collect.Add(Actual_Stress_Table(TOCLevel, Title, TitleWorst, TitleEnd, ActWorstStress, IsLiftAnal))
            Collect.Add(col)         'Add the Load by Load Compression Stresses
            Collect.Add(colPressure) 'Add the Load by Load Pressure Stresses
        End If
        Return New OutputResult(Collect.With, ActWorstStress.Result)
    End Function

    Private Function Actual_Stress_Table(ByVal _TOCLevel As Integer, ByVal TOC_Entry As String,
                                         ByVal Title_Line1 As String, ByVal Title_Line2 As String,
                                         ByVal ActStress As ClsActual_Indian_Collection,
                                         ByVal LiftAnal As Boolean) As ClsOutput_Collection
        Dim Elevs As List(Of Double) = New List(Of Double), Ms As New List(Of Double), Shears As New List(Of Double), Ps As New List(Of Double)
        Dim fas As New List(Of Double), fbs As New List(Of Double), fts As New List(Of Double), Allows As New List(Of Double), Case1 As New List(Of Double)    'Create Data Arrays for Reports
        ' Stored values are scaled for display: N to kN, N·m to kN·m, and Pa to MPa.
        For AllowIter As Integer = 0 To ActStress.Count - 1     'Cycle Through all Stresses 
            Dim oActStress As ClsActual_Indian = ActStress(AllowIter)      'Working Actual Stress
            With oActStress 'Populate Arrays for ClsTable Data Fill
                Elevs.Add(.ElBot)
                Shears.Add(.Shear / 1000)
                Ms.Add(.Moment / 1000)
                Ps.Add(.Vertical / 1000)
                fas.Add(.Fa / 1000000)
                fbs.Add(.Fb / 1000000)
                fts.Add((.Fa + .Fb) / 1000000)      'Populates Combined Stress due to Longitudinal Tension
                Allows.Add(.Allow / 1000000)
                Case1.Add(.Case1)
            End With

        Next
        With New Reports.Add.ClsTableData(Me, _TOCLevel, TOC_Entry, Title_Line1, Title_Line2, False, True, True)       'Set up the Report Output
            If LiftAnal Then
                ' ElBot is stored in feet, so this column is tagged ENGLISH, unlike the metric
                ' columns that follow.
                .Cols.AddDouble("Elev", "", Unit.Elevation.Places3, Elevs, "ENGLISH", GlobalVars.UnitsGlobal)
            Else        'Operating
                .Cols.AddDouble("Bot El", "", Unit.Elevation.Places3, Elevs, "ENGLISH", GlobalVars.UnitsGlobal)
            End If
            .Cols.AddDouble("Shear", "", Unit.Force.Kip_KN, Shears, "METRIC", GlobalVars.UnitsGlobal)
            .Cols.AddDouble("Moment", "", Unit.Moment.Kft_KNm, Ms, "METRIC", GlobalVars.UnitsGlobal)
            .Cols.AddDouble("Vert", "", Unit.Force.Kip_KN, Ps, "METRIC", GlobalVars.UnitsGlobal)
            .Cols.AddDouble(" fa ", "", Unit.Stress.Ksi_Mpa.Places2, fas, "METRIC", GlobalVars.UnitsGlobal)
            .Cols.AddDouble(" fb ", "", Unit.Stress.Ksi_Mpa.Places2, fbs, "METRIC", GlobalVars.UnitsGlobal)
            .Cols.AddDouble(" ftot ", "", Unit.Stress.Ksi_Mpa.Places2, fts, "METRIC", GlobalVars.UnitsGlobal)
            .Cols.AddDouble(" ftot ", "", Unit.Stress.Ksi_Mpa.Places2, fts, "METRIC", "ENGLISH")
            .Cols.AddDouble("Allow", "Comp", Unit.Stress.Ksi_Mpa.Places2, Allows, "METRIC", "ENGLISH")
            .Cols.AddDouble("Allow", "Comp", Unit.Stress.Ksi_Mpa.Places2, Allows, "METRIC", GlobalVars.UnitsGlobal)
            .Cols.AddDouble("Case1", "", Unit.Unity.Places3, Case1, "METRIC", GlobalVars.UnitsGlobal)
            .Notes.AddLine("fa     = Axial Stress                    | fb    = Bending Stress")
            .Notes.AddLine("ftot   = Combined Axial & Bend: fa + fb  | Case1 = Unity Ratio: ftot / Allow ")
            .Notes.AddLine("Allow  = Allowable Compressive Stress Calculated from Para 4.3.3 multiplied by FS")
            Return .Output(Nothing, True)
        End With
    End Function

    ''' <summary>Stiffening Ring Analysis per BS 4076, Paragraph B4</summary>
    Public Overrides Function StiffeningRingStatic(ByVal TOCLevel As Integer) As OutputResult
        Dim Col As New ClsOutput_Collection
        Dim Ixx As Single, Area As Single, FS As Single
        Dim Shell_Width As String = ""
        Dim Check As String = ""
        ' With at most one ring, each element's thickness is checked against D/300 instead of
        ' checking individual rings.
        If RiserStiffRings.Count <= 1 Then    'Report entire table as ONE
            Dim Elevs As New List(Of Double), OD As New List(Of Double), dT As New List(Of Double)
            Dim Tmin As New List(Of Double), TRatio As New List(Of Double), VickerCalc As New List(Of Object)
            Check = "PASS"  'Default, nothing leaps our attention as bad
            For RingIter As Integer = 0 To RisElems.Count - 1    'Cycle through each Riser Component
                Dim RE As ClsRisElem = RisElems(RingIter)
                ' Elevation is converted to metres, including the reference adjustment.
                Dim El1 As Double = RE.Elevation * 0.304801 + RefElevs.Elev_Adj * 0.304801     'Element Elevation
                Dim D As Double = RE.OD * 0.304801           'Diameter in Meters
                Dim T1 As Double = RE.Thick(Config.Corroded) * 25.4
                ' tmin is D/300 in mm. Example: D = 3.0 m gives tmin = 10 mm, and t = 12 mm gives
                ' a ratio of 0.833, which passes.
                Dim Tmin1 As Double = D / 300 * 1000
                Dim tAct As Double = Tmin1 / T1
                Dim Line1 As Object
                ' The check is strict, so t equal to tmin fails. One failing element sets Check to
                ' FAIL for the whole stack, and it never returns to PASS.
                If T1 > Tmin1 Then Line1 = "Pass: t > tmin" Else Line1 = "Fail, Ring Req'd" : Check = "FAIL"
                Elevs.Add(El1)
                OD.Add(D)
                dT.Add(T1)
                Tmin.Add(Tmin1)
                TRatio.Add(tAct)
                VickerCalc.Add(Line1)
            Next
            With New Reports.Add.ClsTableData(Me, TOCLevel, $"{RiserName}Stiffening Ring Analysis", $"{RiserName}Check Stiffening Rings per BS 4076 Para B.4", "If thickness > 300 • d then no rings are required", False, True, True)
                .Cols.AddDouble("Elev", "", Unit.Elevation.Places3, Elevs, "METRIC", GlobalVars.UnitsGlobal)
                .Cols.AddDouble("d", "", Unit.Length.Ft_m_3places, OD, "METRIC", GlobalVars.UnitsGlobal)
                .Cols.AddDouble("t", "", Unit.Length.In_mm, dT, "METRIC", GlobalVars.UnitsGlobal)
                .Cols.AddDouble("tmin", "", Unit.Length.In_mm, Tmin, "METRIC", GlobalVars.UnitsGlobal)
                .Cols.AddDouble("Ratio", "tmin/t", Unit.Unity.Places3, TRatio, "NONE", "NONE")
                .Cols.AddCol("Result", "", Unit.String, 0, 1, VickerCalc, "NONE", "NONE")
                Col.Add(.Output(Nothing, True))
            End With
            Col.AddBlank()
            If Check = "PASS" Then
                Col.AddLine("All checks passed, no stiffening rings are required on the stack.", System.Windows.Media.Colors.Green, System.Windows.HorizontalAlignment.Center, 12, General.HTMLFontStyle.Regular)
            Else
                Col.AddLine("All checks did NOT pass, therefore the stack requires stiffening at one or more locations.", System.Windows.Media.Colors.Red, System.Windows.HorizontalAlignment.Center, 12, General.HTMLFontStyle.Regular)
            End If
            Col.AddBlank()

        Else    'Stiffening Rings at Various Locations
            Dim Elevs As New List(Of Object), Lss As New List(Of Object), LmaxS As New List(Of Int32) 'LmaxS To Display Assoc Ring No.
            Dim Inertias1 As New List(Of Object), Inertias2 As New List(Of Object), Inertias3 As New List(Of Double) 'RatioL and RatioI
            Dim ws = New List(Of Double), te = New List(Of Double)    'Populate Arrays
            Dim Istiff = New List(Of Object), LMaxAct = New List(Of Double), LsLmax = New List(Of Double)
            Dim Name As New List(Of String)   'Name of Stiffener
            If RiserStiffRings.Count = 0 Then Return Nothing
            Check = "PASS"  'Default, nothing leaps our attention as bad
            For R1Iter As Integer = 0 To RiserStiffRings.Count - 1    'Cycle through each Riser Component
                Dim RingNum As Integer = R1Iter + 1      'For the sake of user 1 based numbering system
                LmaxS.Add(RingNum) 'Display Stiff Ring Number
                Dim OneStiffenRing As RiserStiffeningRing = RiserStiffRings(R1Iter)  'Current Ring All Elevations
                Dim StiffEl As Double = OneStiffenRing.Elevation
                ' The shell diameter and thickness for each ring come from the element found at
                ' the ring's elevation.
                Dim FoundRisElem = RisElems.FindElem(StiffEl)
                With OneStiffenRing 'Current ring
                    Elevs.Add(.Elevation + RisElems.Elev_Adj)
                    Name.Add(.Stiff_Ring_ID) 'Ring ID
                    Dim D As Double = FoundRisElem.OD * 0.304801           'Diameter in Meters, Current component
                    ' te is D/200 in mm. Example: D = 3.0 m gives te = 15 mm and we = 240 mm.
                    Dim te1 As Double = D * 1000 / 200 'te
                    Dim we1 As Double = 16 * te1  'we = 16*te
                    ' we*te^3/12 is in mm^4; 0.1^4 converts it to cm^4. Example: 240*15^3/12 =
                    ' 67500 mm^4, which is 6.75 cm^4.
                    Ixx = (we1 * te1 ^ 3 / 12) * 0.1 ^ 4 'Moment about x axis because z is the strength
                    Inertias2.Add(Ixx)
                    ' The ring's combined Iy is converted from in^4 to cm^4 so it matches Ie.
                    Dim sect As Double = .SectProp(False).Comb_Iy * Unit.MomOfInertia.In_Cm.Metric_Per_English
                    Istiff.Add(sect)
                    ws.Add(we1)
                    te.Add(te1)
                    Dim Ls As Double = .Stiffener_Spacing * 0.304801 'Meters
                    Lss.Add(Ls)
                    ' Area holds the Ie/Is ratio reported in the last column.
                    Area = Ixx / sect
                    FS = Area

                    If FS < 1 Then Shell_Width = "PASS" Else Shell_Width = "FAIL" : Check = "FAIL"
                    Inertias3.Add(Area)
                    Inertias1.Add(Shell_Width)

                    Dim Tmin1 As Double = FoundRisElem.Thick(Config.Corroded) * 25.4     'Thickness in MM

                    ' Lmax is 1500*t, converted from mm to m. Example: t = 12 mm gives Lmax = 18
                    ' m, and a spacing of 9 m gives Ls/Lmax = 0.5.
                    Dim Lmax As Double = 1500 * Tmin1 / 1000        'Allow Spacing of Rings
                    LMaxAct.Add(Lmax)
                    Dim DivFactor As Double = Ls / Lmax
                    LsLmax.Add(DivFactor)
                End With 'Add to Array
            Next
            With New Reports.Add.ClsTableData(Me, TOCLevel, $"{RiserName}Stiffening Rings per BS 4076", $"{RiserName}Stiffening Ring check per BS 4076 Para B.4", "", False, True, True)
                .Cols.AddInteger(LmaxS, "Num", "")
                .Cols.AddStrings(Name, "Stiff", "Ring", System.Windows.HorizontalAlignment.Center)
                .Cols.AddCol("Elev", "", Unit.Elevation.Places3, Elevs)
                .Cols.AddCol("Ls", "", Unit.Elevation.Places3, 2, 1, Lss, "METRIC", GlobalVars.UnitsGlobal) 'Ls in Meters throughout
                .Cols.AddDouble("Lmax", "", Unit.Elevation.Places3, LMaxAct, "METRIC", GlobalVars.UnitsGlobal)  'Mixed units makes internal units and reporting units differ.
                .Cols.AddDouble("te", "", Unit.Length.In_mm, te, "METRIC", GlobalVars.UnitsGlobal)
                .Cols.AddDouble("we", "", Unit.Length.In_mm, ws, "METRIC", GlobalVars.UnitsGlobal)         'Width of Equivalent Stiffener per Para B.4
                .Cols.AddCol("Ie", "", Unit.MomOfInertia.In_Cm, 2, 1, Inertias2, "METRIC", GlobalVars.UnitsGlobal)
                .Cols.AddCol("Is", "", Unit.MomOfInertia.In_Cm, 2, 1, Istiff, "METRIC", GlobalVars.UnitsGlobal)
                .Cols.AddDouble("Ratio", "Ls/Lmax", Unit.Unity.Places3, LsLmax)
                .Cols.AddDouble("Ratio", "Ie/Is", Unit.Unity.Places3, Inertias3, "NONE", GlobalVars.UnitsGlobal, 1)
                .Notes.AddLine("Ls   = Sum Of 1/2 Of Distances On Each side Of Stiffening Ring")
                .Notes.AddLine("Lmax = Maximum spacing of stiffeners:  1500*t ")
                .Notes.AddLine("Is   = Moment Of Inertia Of Stiffener")
                .Notes.AddLine("te   = Equivalent thickness required for shell = D/200")
                .Notes.AddLine("we   = Equivalent width: 16*te")
                .Notes.AddLine("Ie   = Equivalent Stiffness required for stiffener: we*te^3 / 12  (Para B.4)")
                Col.Add(.Output(Nothing, True))
            End With
        End If
        Return New OutputResult(Col, Check)
    End Function

#End Region
#Region " LoadCombinations "
    Public Sub StdLoadCombinations(ByRef Combos As ClsLoadCombo_Collection, ByVal IsGuyed As Boolean, ByVal IsHot As Boolean) Implements IStressStandard.StdLoadCombinations
        Dim LF As Double = 1.0            'Stress Factors to be deviced
        Dim LFs As ClsLoadFac_Collection
        Dim DisclaimerWarning As Boolean = False
        ' BS 4076 combinations are always flagged ASD and automatic, whatever the wind or seismic
        ' basis.
        Combos.ASD = True
        Combos.Automatic = True
        Combos.Description.Add("Wind Combinations:")
        Dim WindIsASD As Boolean = Codes().WindConversion().ASD
        Select Case WindIsASD       'Verify if ASD or LRFD
            Case False
                ' For an ultimate (LRFD) wind code, LF = 0.667 scales the combination so that
                ' factored loads are compared with service allowables.
                LF = 1 / 1.5    'premultiplies the stress to back out the load factors if Code is LRFD
                Combos.Description.Add("  The wind criteria specified is based upon ultimate loads and the")
                Combos.Description.Add("  BS 4076 code is based upon service loads (ASD), which is inconsistent.")
                Combos.Description.Add("  Since ultimate loads are generally 1.5 times higher than service loads,")
                Combos.Description.Add("  a stress factor of 1 / 1.5 = 0.67 is used.")
            Case True        'BS 4076 is an ASD Model, Therefore All loads are ASD
                ' These are plain string matches on the wind code key. Any other ASD wind code
                ' falls through to the generic note and the disclaimer.
                If Codes().Code_Wind = "Code_Wind_BS6399" Then
                    With Combos.Description
                        .Add("  The BS 6399 code is referenced in BS 4076, and so load factors of 1 are ")
                        .Add("  used since BS 4076 provides no specific load combinations.")
                    End With
                ElseIf Codes().Code_Wind = "Code_Wind_BSCP3" Then
                    With Combos.Description
                        .Add("  The BS CP 3 Ch V code is referenced in BS 4076, and so load factors of 1 are ")
                        .Add("  used since BS 4076 provides no specific load combinations.")
                    End With
                Else
                    With Combos.Description
                        .Add("  The wind criteria specified is based upon service loads (ASD) and the")
                        .Add("  BS 4076 code is also based upon service loads, and so the load combinations")
                        .Add("  are set up based upon normal combinations with load factors of 1")
                    End With
                    ' Only the generic ASD wind path triggers the disclaimer. The two referenced
                    ' BS wind codes do not.
                    DisclaimerWarning = True
                End If
        End Select
        LFs = New ClsLoadFac_Collection 'Init Load Factors
        LFs.AddDead(1)
        LFs.AddWind(1)
        ' The wind combinations are always added first, D+W then D+L+W. The seismic ones follow
        ' only if a seismic code is selected.
        Combos.AddGuyorSelf("D+W", True, True, LF, LFs, IsGuyed)      'Add Default Wind Combinations
        LFs = New ClsLoadFac_Collection 'Init Load Factors
        LFs.AddDead(1)
        LFs.AddWind(1)
        LFs.AddLive(1)
        Combos.AddGuyorSelf("D+L+W", True, True, LF, LFs, IsGuyed)      'Add Default Wind Combinations

        If Codes().Code_Seismic <> "Code_Seismic_None" Then        'Seismic Combinations
            'BS 4076 is an ASD Model, Therefore seismic combinations must be adjusted if LRFD is deisgn basis
            Combos.Description.Add("")
            Combos.Description.Add("Seismic Combinations:")
            ' Any basis other than the exact string "ASD" is treated as ultimate and gets the
            ' 0.667 factor.
            Select Case Codes().SeismicDescriptions.Basis
                Case "ASD"
                    ' LF is reset here because the wind section may have left it at 0.667.
                    LF = 1
                    With Combos.Description
                        .Add("  The seismic loads are based upon ASD, and so load factors of 1 are used.")
                    End With
                Case Else
                    LF = 1 / 1.5    'premultiplies the stress to back out the load factors if Code is LRFD
                    With Combos.Description
                        .Add("  The seismic criteria specified is based upon ultimate loads and the")
                        .Add("  BS 4076 code is based upon service loads (ASD), which is inconsistent.")
                        .Add("  Since ultimate loads are generally 1.5 times higher than service loads,")
                        .Add("  a stress factor of 1 / 1.5 = 0.67 is used.")
                    End With
            End Select
            LFs = New ClsLoadFac_Collection 'Init Load Factors
            LFs.AddDead(1)
            LFs.AddSeismic(1)
            Combos.AddGuyorSelf("D+E", True, True, LF, LFs, IsGuyed)      'Add Default Seismic Combinations
            LFs = New ClsLoadFac_Collection 'Init Load Factors
            LFs.AddDead(1)
            LFs.AddSeismic(1)
            LFs.AddLive(1)
            Combos.AddGuyorSelf("D+L+E", True, True, LF, LFs.Clone, IsGuyed)      'Add Default Seismic Combinations
        End If
        If DisclaimerWarning Then Combos.AddDisclaimer()     'Add a disclaimer note indicating ASD code used with ASD load factors
    End Sub

#End Region
#End Region
End Class

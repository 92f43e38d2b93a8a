''' <summary>
''' Defines the AISC 360 fatigue standard for a riser, which owns a category list, a design-life
''' value and the UI entries, and produces both an input echo and the vortex-shedding fatigue check.
''' FatigueStresses takes the member end moments of the vortex fatigue load from the FEA results and
''' turns each riser element's resultant moment into a stress range. It then looks up the element's
''' category by elevation and divides the stress range by the category's allowable range to get a
''' unity ratio. Each ratio also updates that element's worst-stress record, and the rows are
''' returned as a report table. Validate and FileIO hand the list's part to the collection.
''' </summary>
<Serializable> _
Public Class ClsFatigue_AISC36010_Parent
    Inherits FatigueBase
    Implements IFatigueStandard


#Region " Constructors "
    Public Sub New()
        TitleUI = New UIEntry(Me, "Title", UITypes.Title, Unit.String, Title, "American Institute of Steel Construction 360-16", "TitleUI") With {.Description = Title}
        ' The new collection already holds one default entry from its own constructor, and setting
        ' Parent ties the collection to this standard.
        CategoriesList = New ClsFatigue_AISC36010_Collection With {.Parent = Me}
        FatigueButtonUI = New UIButton(Me, "FatigueButton", "Categories", "Click to enter the fatigue categories for the stack.", "FatigueButtonUI") With {.Description = "Enter Fatigue Categories"}
        FatigueButtonUI.ClickMethod = AddressOf FatigueButtonClick
        Code_Fatigue = "Code_Fatigue_AISC36010"
        XMLData = New XMLReadMultipleFiles
        XMLData.AddDatatables(My.Resources.Fatigue, "Fatigue")
        Header = "Fatigue AISC 360-10"
        TyrsLife = 20
    End Sub
#End Region

#Region " Clone Function "
    Function Clone() As ClsFatigue_AISC36010_Parent
        ' DynMode and CategoriesList are copied through their own Clone methods, and a Nothing
        ' value stays Nothing because of the null-conditional access; CloneBase is then applied to
        ' the new object.
        Clone = New ClsFatigue_AISC36010_Parent With {
        .Title = Title,
        .Code_Fatigue = Code_Fatigue,
        .DynMode = DynMode?.Clone,
        .TyrsLife = TyrsLife,
        .CategoriesList = CategoriesList?.Clone}
        CloneBase(Clone)
    End Function
#End Region

#Region " User Interface "
    Property Title As String = "Standard: AISC 360-16"
    Property TitleUI As UIEntry
    Property CategoriesList As ClsFatigue_AISC36010_Collection
    ''' <summary>
    ''' Assignments are ignored. The getter builds the caption from the live count, so 3 entries
    ''' give "3 Entries".
    ''' </summary>
    Property FatigueButton As String
        Set(value As String)
        End Set
        Get
            If CategoriesList.Count > 0 Then FatigueButton = CategoriesList.Count.ToString & " Entries" Else FatigueButton = "0 Entries"
        End Get
    End Property
    Property FatigueButtonUI As UIButton


    Sub FatigueButtonClick()
        ' Validate runs after the grid editor returns, so the errors reflect the edited list.
        WPFUserInputDG.Edit(CategoriesList, "Fatigue Category AISC 360", 500, 450)
        Validate()
    End Sub

    Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            Return {
                TitleUI,
                FatigueButtonUI,
                TyrsLifeUI}
        End Get
    End Property


#End Region

#Region " Input Echo "
    Overrides ReadOnly Property InputEcho As ClsOutput_Collection
        Get
            InputEcho = New ClsOutput_Collection
            InputEcho.Add(InputEchoBuilder.Standard(Me, 1, "Fatigue Criteria", $"Fatigue Criteria:  {DescriptionLong}"))
            InputEcho.Add(CategoriesList.Generate_Output(GlobalVars.UnitsGlobal))
        End Get
    End Property
#End Region

#Region " Validations "
    Overrides Sub Validate()
        ClearErrorsAll()
        ' During a lift analysis the errors are cleared and no checks run.
        If GlobalVars.IsLiftAnalysis = True Then Exit Sub
        ValueMeets("TyrsLife", TyrsLife, ">", 0, Unit.None.Places1, Header, "", True, False, 0.01)
        ' An empty list puts an error on the FatigueButton entry, and GetErrors then attaches the
        ' list's own errors to that same entry under this header.
        If CategoriesList.HasItems = False Then
            AddError(NameOf(FatigueButton), "No Categories have been entered.", Header)
        End If
        GetErrors(CategoriesList, NameOf(FatigueButton), Header)
    End Sub

#End Region

#Region " File I/O "

    Overrides Sub FileIO(prefix As String) Implements IFatigueStandard.FileIO
        ' The class segment is appended before both the life value and the category list, so the
        ' list's keys nest under the same extended prefix.
        prefix &= "AISC36010."
        LineIO(prefix & $"LIFE", TyrsLife, 50)
        'Category List
        CategoriesList.FileIO(prefix)
    End Sub

#End Region

#Region " Stress Calculations "
    Public Overrides Function FatigueStresses(TOCLevel As Integer) As OutputResult
        Dim VortexLoadNum As Integer = PrimaryLoads.Find_LoadType_Index("Vortex Fatigue")
        ' Without a "Vortex Fatigue" load there is nothing to check, so an empty result is
        ' returned.
        If VortexLoadNum = -1 Then Return New OutputResult 'no vortex bending moments
        Dim VorLoadName As String = PrimaryLoads(VortexLoadNum).Desc_Long
        Dim VorLoadNum As Integer = PrimaryLoads(VortexLoadNum).Number


        'Get the Fatigue Category List
        If CategoriesList.Count > 0 Then
            ' When the list has entries, the top entry is set to the stack height so that it
            ' reaches the top of the riser.
            CategoriesList(0).Elevation = StackHt()
        Else
            'category list will be populated with a default below.
        End If

        Dim TotalMoment As New List(Of Double)
        Dim RisMems As ClsMemb_Collection = FEA.Members.FilteredByRiserName(RiserName)
        ' This first pass only tests whether any vortex moment exists. Each member's resultant is
        ' the vector magnitude of My and Mz at its end, fetched with the load index plus one.
        For n = 0 To RisMems.Count - 1
            Dim Memb As ClsMemb = RisMems(n)
            Dim ForcesjLoad As ClsMembEndForce = FEA.MemberEndForces.GetForces(Memb.Num, ClsMembEndForce.TypeForces.End_,
                                                                               VortexLoadNum + 1)
            Dim TotalMomentMag As Double = (ForcesjLoad.My ^ 2 + ForcesjLoad.Mz ^ 2) ^ 0.5
            TotalMoment.Add(TotalMomentMag)
        Next
        ' When all the moments are zero there is no vortex response, so the report is skipped
        ' before any default category is added.
        If TotalMoment.Sum.IsZero(0.0001) = True Then Return New OutputResult

        ' Adding this entry means Find_Fatigue_Criteria below always returns an entry, because
        ' with at least one item its last entry catches any elevation.
        If CategoriesList.Count = 0 Then
            CategoriesList.Add(New ClsFatigue_AISC36010 With {
                .Parent = Me,
                .Category = "C",
                .Elevation = StackHt()})
        End If

        Dim RisElevation, RisElBottom, FatigueElev As Double
        Dim ForcesjLoading As ClsMembEndForce
        Dim Fsr, Fth As Double
        Dim MA2, MW_, MTp As String
        Dim NumCycles As ULong = DynMode_Vortex.NumCycles

        'Setup the data for a table output
        Dim RisNum As New List(Of Object)
        Dim Element As New List(Of Object)
        Dim Elevation As New List(Of Object)
        Dim MomentRange As New List(Of Object)
        Dim AllowStressRange As New List(Of Object)
        Dim Fatigue_Ratios As New List(Of Object)
        Dim F_th As New List(Of Object)
        Dim Cf As New List(Of Object)
        Dim Cat As New List(Of String)
        Dim A2Ren As New List(Of Object)
        Dim WRen As New List(Of Object)
        Dim tpRen As New List(Of Object)


        ' RisElems and RisMems are indexed together, so both must list the riser's elements in the
        ' same order, and RisMems must have at least as many items.
        For n = 0 To RisElems.Count - 1
            Dim RisElem As ClsRisElem = RisElems(n)
            Dim Memb As ClsMemb = RisMems(n)
            RisElevation = RisElem.Elevation
            RisElBottom = RisElems.ElBot(RisElem)
            ForcesjLoading = FEA.MemberEndForces.GetForces(Memb.Num, ClsMembEndForce.TypeForces.End_, VortexLoadNum + 1)
            Dim TotalMomentMag As Double = (ForcesjLoading.My ^ 2 + ForcesjLoading.Mz ^ 2) ^ 0.5


            ' The stress range is twice the bending stress M/S, divided by 1000. For example, M =
            ' 120000 and S = 60 give 2 × 2000 / 1000 = 4.
            Fth = 2 * (TotalMomentMag / RisElem.SecMod(IsCorroded)) / 1000

            With CategoriesList.Find_Fatigue_Criteria(RisElevation)
                ' The category details are loaded and the cycle count is set before Calc_Fsr
                ' computes the allowable range in English units. The ratio is the demand Fth over
                ' Fsr, so Fth 4 and Fsr 8 give a ratio of 0.5.
                .GetFatigueAISC36010CategoryDetails()
                .NumCycles = NumCycles
                Fsr = .Calc_Fsr("ENGLISH")
                FatigueElev = Fth / Fsr
                ' 2a, w and tp are converted from inches for display only when they are positive;
                ' otherwise they show "N/A", as the table notes explain.
                MA2 = CStr(If(.A2 > 0.0, Units.Length.From.Inches(.A2).DisplayUnit, "N/A"))
                MW_ = CStr(If(.W > 0.0, Units.Length.From.Inches(.W).DisplayUnit, "N/A"))
                MTp = CStr(If(.Tp > 0.0, Units.Length.From.Inches(.Tp).DisplayUnit, "N/A"))
                'Add values to the output table
                RisNum.Add(RisElevation) 'need to supply a number to the reporting function but it shows it as the Elevation using the mask
                ' Several lists hold something other than their names suggest. Element gets the
                ' bottom elevation, Elevation gets the moment divided by 12000, MomentRange gets
                ' the computed stress range Fth, and AllowStressRange gets Fsr.
                Element.Add(RisElBottom)
                Elevation.Add(TotalMomentMag / 12000)
                Cf.Add(.Cf)
                F_th.Add(.Fth)
                MomentRange.Add(Fth)
                AllowStressRange.Add(Fsr)
                Fatigue_Ratios.Add(FatigueElev)
                Cat.Add(.Category)
                A2Ren.Add(MA2)
                WRen.Add(MW_)
                tpRen.Add(MTp)

                'Check for Max Fatigue
                Dim MaxFatigueLoc As New ClsWorstRisStress
                With MaxFatigueLoc
                    .ElTop.Feet.Value = RisElevation
                    .ElBot.Feet.Value = RisElBottom
                    .LoadNum.All.Value = VorLoadNum
                    .LoadCase = VorLoadName
                    .ControllingCase = "Fatigue due to Vortex Shedding"
                    .Ratio.Places3.Value = FatigueElev
                End With

                ' This updates the worst-stress record of the n-th element, so WorstRisStresses
                ' needs an entry for each element.
                WorstRisStresses(n).CheckWorst(MaxFatigueLoc)
            End With
        Next


        Dim ColElevation As String = Html.Subscript("Top", "Elv")
        Dim ElementBot As String = Html.Subscript("Bot", "Elv")
        Dim ColElement As String = Html.Subscript("C", "at")
        Dim ColCf As String = Html.Subscript("C", "f")
        Dim ColFth As String = Html.Subscript("F", "th")
        Dim Colaa As String = Html.Subscript("2", "a")
        Dim Colw As String = "w"
        Dim Coltp As String = Html.Subscript("t", "p")

        Dim ColMomentRange As String = "Moment"
        Dim ColAllowStressRange As String = Html.Subscript("S", "range")
        Dim ColActStressRange As String = Html.Subscript("F", "sr")
        Dim ColFatigue_Ratios As String = "Unity"

        With New Reports.Add.ClsTableData(Me, TOCLevel, RiserName & "Fatigue Stress Load", RiserName & "Vortex Shedding Fatigue Analysis", "Fatigue Analysis per AISC 360-16", False, True, True)
            .Cols.AddCol(ColElevation, "", Unit.Elevation.Places3, RisNum)
            .Cols.AddCol(ElementBot, "", Unit.Elevation.Places3, Element)
            .Cols.AddStrings(Cat, ColElement)
            .Cols.AddCol(ColCf, "", Unit.Scientific.Places2, Cf)
            .Cols.AddCol(ColFth, "", Unit.Stress.Ksi_Mpa.Places2, F_th)
            .Cols.AddCol(Colaa, "", Unit.Length.In_mm, A2Ren)
            .Cols.AddCol(Colw, "", Unit.Length.In_mm, WRen)
            .Cols.AddCol(Coltp, "", Unit.Length.In_mm, tpRen)

            .Cols.AddCol(ColMomentRange, "", Unit.Moment.Kft_KNm, Elevation)
            ' The S_range column shows the computed stress range and the F_sr column shows the
            ' allowable Fsr, which matches the notes below.
            .Cols.AddCol(ColAllowStressRange, "", Unit.Stress.Ksi_Mpa.Places2, MomentRange)
            .Cols.AddCol(ColActStressRange, "", Unit.Stress.Ksi_Mpa.Places2, AllowStressRange)
            .Cols.AddCol(ColFatigue_Ratios, "", Unit.Unity.Places3, Fatigue_Ratios)
            .Notes.AddLine($"{ColAllowStressRange} = 2 • Bending Stress")
            .Notes.AddLine($"{ColActStressRange} = Design Stress Range per Section 3.3")
            .Notes.AddLine($"N  = Num Of Cycles Calculated from Vortex Shedding Analysis = {Format(NumCycles, "0.00E00")}")
            .Notes.AddLine($"{Colaa} = Length Of the non-welded root face In dir Of the thk Of the tension-loaded plate")
            .Notes.AddLine("w  = Leg size Of reinforcement Or contouring fillet, in dir of thk of tension-loaded plate.")
            .Notes.AddLine($"{Coltp} = Thickness of the tension loaded plate")
            .Notes.AddLine("N/A = Not Applicable, the terms 2a, w And tp are only necessary if Category Is C' or C''")
            ' The unity ratios become the result value that goes alongside the table output.
            Return New OutputResult(.Output, Fatigue_Ratios.ToResult)
        End With

    End Function

#End Region

End Class

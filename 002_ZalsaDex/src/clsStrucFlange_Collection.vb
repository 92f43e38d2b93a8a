' Manages the structural flanges attached along a riser stack. It builds their drawing entities,
' an input echo and a weight table, runs a per-flange stress check over FEA load cases, and
' validates clearance between neighbouring flanges. New items are refused when no riser is set,
' and otherwise take the riser's materials, default flange data and the previous flange's
' material. For each flange, the analysis finds the matching FEA member and the elements above and
' below. It runs that flange's Calculations for each qualifying stress load, feeding one
' worst-case collection. The overall PASS or FAIL comes from the largest ratio across all flanges.
Imports ZalsaDex.Structural.Shapes.Pipe
Imports ZalsaDex.TankFloor
Imports ZalsaDex.Reports
Imports ZalsaDex.Reports.Add

<Serializable> Public Class ClsStrucFlange_Collection
    Inherits StackAttachDiscreteCollection(Of ClsStrucFlange)
    Implements IUserInputs, IInputEcho


#Region "Cloning"
    Function Clone() As ClsStrucFlange_Collection
        ' The copy keeps the same Parent, and each flange is cloned individually.
        Clone = New ClsStrucFlange_Collection With {.Parent = Parent}
        Clone.AddRange(From x In Me Select c = x.Clone)
    End Function
#End Region

#Region "Constructor"
    Public Sub New()
        Defaults()
    End Sub
    Private Sub Defaults()
        Me.Header = "Structural Flange(s)"
        Me.StackAttachLoadType = "Point"

        'Set the Draw the Layer Properties, not the Contact Face Layer
        Layer = "Structural Flange"                     'draw everything on this layer
        LayerElevations = "Elevations Struc Flanges"   'Elevations
        ' This key tags the collection's entries in the project file.
        FileIOKey = "_STRUCFLG_"
    End Sub
#End Region

#Region "Geometry"
    Public Overrides Function Entities(Optional Adjust As ClsEntitiesAdjust = Nothing) As devDept.Eyeshot.EntityList
        Entities = New devDept.Eyeshot.EntityList

        ' An exception leaves the loop, and the entities gathered up to that point are returned.
        Try
            For Each E As ClsStrucFlange In Me
                With E
                    ' A flange within ElevMatch tolerance of the riser top is snapped to RiserHT
                    ' on the item itself, so later checks see the exact top value.
                    If ElevMatch(.Elevation, RiserHT) Then .Elevation = RiserHT 'to grab the flange flush with the top of Throat

                    Dim New_Ents As New devDept.Eyeshot.EntityList
                    ' Strictly interior flanges pass True as the last argument and flanges exactly
                    ' at 0 or at the top pass False; any other elevation matches neither branch
                    ' and adds nothing, because New_Ents stays an empty list.
                    If .Elevation > 0 And .Elevation < RiserHT Then
                        'Interior Elevation, offset Entities due to the way the Throat offset is handled. (Needed for StrucFlange and Thickness Chg)
                        New_Ents = .Entities1(RefElevs.Elev_Adj(), 0.0, False, False, True)

                    ElseIf ElevMatch(.Elevation, 0) Or ElevMatch(.Elevation, RiserHT) Then
                        New_Ents = .Entities1(RefElevs.Elev_Adj(), 0.0, False, False, False)
                    End If
                    If New_Ents IsNot Nothing Then
                        Entities.AddRange(New_Ents)
                    End If
                End With
            Next
            'If entities were problematic & need to be restored into the document 
            If Adjust IsNot Nothing Then Adjust.TranslateOrigin(Entities)
        Catch ex As Exception

        End Try
    End Function
#End Region

#Region "Input Echo"
    Public Overrides Function InputEcho(TOCLevel As Integer) As ClsOutput_Collection Implements IInputEcho.InputEcho
        InputEcho = New ClsOutput_Collection
        ' An empty collection echoes nothing, not even the header.
        If Me.Count = 0 Then Return InputEcho.With

        InputEcho.AddHdr(TOCLevel, $"{Riser.RiserType}{Header}", Nothing, "", "NEUTRAL", System.Windows.HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        InputEcho.AddBlank()

        For x As Integer = 0 To Me.Count - 1
            ' Flanges are numbered from 1 in the echo.
            InputEcho.Add(Me(x).InputEcho(TOCLevel + 1, Riser.RiserType, x + 1))
        Next
        Return InputEcho.With
    End Function
#End Region

    Protected Overloads Overrides Function OutputWeightTable(TOCLevel As Integer) As ClsOutput_Collection
        Dim Tbl As New ClsTableData(Me, TOCLevel, $"{Riser.RiserType}{StackComponent} [{LoadType}]", Nothing, "", True, True, True)

        Tbl.Cols.Add(Me.Props.ElevUI, "Total")
        Tbl.Cols.Add(New IEntry() {Me.Props.StackOD, Me.Props.Tf, Me.Props.Hg, Me.Props.Tg}, Nothing, False)
        Tbl.Cols.Add(Me.Props.COGUI, COG())
        Tbl.Cols.Add(New IEntry() {Me.Props.FlangeQtyUI, Me.Props.WtFlangeUI, Me.Props.WtGussetsUI, Me.Props.WtBoltsUI}, Nothing, False)
        Tbl.Cols.Add(Me.Props.Weight, Weight())

        Tbl.Notes.AddLine({"Weight = Flange Quantity•(Flange Weight+ Gusset Weight) + Bolt Weight"})
        ' For example, with a 1 in flange thickness and a 0.75 in bolt, the bolt length is
        ' (2+4.5)*1.1 = 7.15 in.
        Tbl.Notes.AddLine({$"Bolt Weight = Based upon Bolt Length of (2*{Me.Props.Tf}+6*{Me.Props.DBolt})*1.1"})
        Return Tbl.Output(Nothing, True)
    End Function

#Region "StrucFlg_Analysis"
    Public Function StrucFlg_Analysis(TOCLevel As Integer, FEA As ClsRisFEA, LoadCombos As ClsLoadCombo_Collection, StressCode As String, LiftAnal As Boolean, Flg_Bolt_Spacing_Multiple As Double, Flg_Bolt_Spacing As Double, ByRef CheckOut As ClsCheckOutput_Collection) As OutputResult
        Dim SummaryOutput As New ClsOutput_Collection
        Dim CheckColl As New List(Of Double)
        ' Without any stress load combinations, only a warning section with NEUTRAL status is
        ' returned and no flange is checked.
        If LoadCombos.NoStress Then
            Dim Text As String = "Structural Flange Analysis Warning"
            SummaryOutput.AddHdr(0, Text, Text, "", "NEUTRAL", System.Windows.HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
            SummaryOutput.AddLine($"{Text}.  " &
                                  "Unable to perform Analysis due to no Stress Load Combinations.  " &
                                  "Please select at least one Stress Load Combination and re-run Analysis.", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            SummaryOutput.AddBlank()
            Return New OutputResult(SummaryOutput, "NEUTRAL")
        End If


        For x As Integer = 0 To Me.Count - 1
            Dim StrucFlg = Me(x)


            Dim EachFlgOutput As New List(Of ClsOutput_Collection)
            Dim EachFlgCheck As New List(Of Object)
            Dim EachFlgLoadNum As New List(Of Integer)
            Dim EachFlgValue As New List(Of String)
            ' One worst-case collection per flange gathers results from all of that flange's loads
            ' and later picks the controlling loads.
            Dim WorstCase As New ClsWorstCase_Collection

            Dim Members = FEA.Members.FilteredByRiserName(Me.RiserName)
            For y As Integer = 0 To FEA.LoadInfo.Count - 1
                Dim L = FEA.LoadInfo(y)
                Dim LoadNum As Integer = L.LoadNum

                Dim IsStress As Boolean = LoadCombos.CheckStress(L.LoadNum)


                'check if Stress Case...
                If (Not LiftAnal And Not L.PrimaryLoad And IsStress) Or
                LiftAnal And IsStress Then
                    ' The member is the one whose end joint lies at the flange elevation within
                    ' 0.01 ft; when none matches, an empty end-force object is used instead of FEA
                    ' forces.
                    Dim MembNum = Members.FirstOrDefault(Function(Memb As ClsMemb) IsEqual(Memb.JointEnd.LengthXY.Feet.Value, StrucFlg.Elevation, 0.01))?.Num
                    Dim ForceEnd As ClsMembEndForce
                    If MembNum Is Nothing Then
                        ForceEnd = New ClsMembEndForce
                    Else
                        ForceEnd = FEA.MemberEndForces.GetForces(MembNum.Value, 2, LoadNum, 0)
                    End If
                    ' The element whose bottom is at the flange is taken as above it, and the
                    ' element containing the elevation as below. At a stack end one of them is
                    ' missing, so each falls back to the other. If both are missing, the load is
                    ' skipped.
                    Dim ElemAbove = RisElems.FindElem_ElBot(StrucFlg.Elevation)
                    Dim ElemBelow = RisElems.FindElem(StrucFlg.Elevation)
                    If ElemAbove Is Nothing Then ElemAbove = ElemBelow
                    If ElemBelow Is Nothing Then ElemBelow = ElemAbove

                    Dim StrucFlg_Summary As New ClsOutput_Collection
                    Dim LoadCombo As ClsLoadCombo = LoadCombos(L.ComboColIndex)
                    If LoadCombo.Stress Then
                        If ElemAbove IsNot Nothing And ElemBelow IsNot Nothing Then
                            Dim Res As ClsOutput_Collection = StrucFlg.Calculations(ElemAbove, ElemBelow, FEA.Config, LoadCombos.ASD, LoadNum, L.Desc(0), ForceEnd, WorstCase, Flg_Bolt_Spacing_Multiple, Flg_Bolt_Spacing, LoadCombo)
                            ' WorstCase is passed into every load's Calculations for this flange,
                            ' so the ratio read here comes from everything collected for the
                            ' flange so far; above 1 is FAIL, so 1.02 fails and 1.0 passes.
                            Dim LoadCombinationCheck As Double = WorstCase.FindMaxRatio
                            Dim LoadCombinationCheckText As String
                            If LoadCombinationCheck > 1 Then LoadCombinationCheckText = "FAIL" Else LoadCombinationCheckText = "PASS"
                            StrucFlg_Summary.Add(Res)
                            EachFlgOutput.Add(StrucFlg_Summary)
                            EachFlgCheck.Add(LoadCombinationCheck)
                            EachFlgLoadNum.Add(LoadNum)
                            EachFlgValue.Add(LoadCombinationCheckText)
                        End If
                    End If
                End If
            Next
            ' The flange's largest load ratio feeds the overall status computed after the loop.
            CheckColl.Add(EachFlgCheck.Max)

            ' Brief output shows only the controlling loads named by WorstCase, while detailed
            ' output shows every load that was calculated.
            If Not IsDetailedOutputFunc() Then
                For Each FEALoadNumber In WorstCase.List_LoadNum
                    ' IndexOf returns -1 for a controlling load with no stored output, and
                    ' AtLeast(0) turns that into the first stored entry.
                    Dim At As Integer = EachFlgLoadNum.IndexOf(FEALoadNumber).AtLeast(0)
                    Dim WorksheetName As String = "Controlling: " & WorstCase.Controlling(FEALoadNumber)
                    Dim FEALoadInfo As FEA_LoadInfo.ClsLoadInfo = FEA.LoadInfo.FindInstanceOfLoadNum(FEALoadNumber)

                    Dim LiftAngle As String = If(LiftAnal, $" Lift Angle = {FEA.Config.RiserAngle} Deg,", "")
                    Dim FindOutputHeaderString As String = $"Structural Flange # {x + 1},{LiftAngle} Load # {FEALoadNumber}"
                    Dim FindOutputHeaderString_Long As String = $"Structural Flange # {x + 1}: Elev {PublicUnits.Unit.Elevation.Places3.SendStrToForm(StrucFlg.Elevation, True, True)},{LiftAngle} Load # {FEALoadNumber}"
                    Dim FindOutputHeaderString_Subtitle As String = $"Load Combination # {FEALoadInfo.LoadNum}, {FEALoadInfo.LoadDesc_Long}"

                    SummaryOutput.AddHdr(TOCLevel + 1, FindOutputHeaderString, FindOutputHeaderString_Long, FindOutputHeaderString_Subtitle, EachFlgValue(At), System.Windows.HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
                    SummaryOutput.AddLine(WorksheetName, Nothing, System.Windows.HorizontalAlignment.Center, 12, General.HTMLFontStyle.Regular)
                    SummaryOutput.AddBlank()
                    SummaryOutput.Add(EachFlgOutput(At))
                Next
            Else
                For x2 As Integer = 0 To EachFlgOutput.Count - 1
                    Dim WorksheetName As String = "Controlling: " & WorstCase.Controlling(EachFlgLoadNum(x2))
                    Dim FEALoadInfo As FEA_LoadInfo.ClsLoadInfo = FEA.LoadInfo.FindInstanceOfLoadNum(EachFlgLoadNum(x2))

                    Dim LiftAngle As String = If(LiftAnal, $" Lift Angle = {FEA.Config.RiserAngle} Deg,", "")
                    Dim FindOutputHeaderString As String = $"Structural Flange # {x + 1},{LiftAngle} Load # {EachFlgLoadNum(x2)}"
                    Dim FindOutputHeaderString_Long As String = $"Structural Flange # {x + 1}: Elev {PublicUnits.Unit.Elevation.Places3.SendStrToForm(StrucFlg.Elevation, True, True)},{LiftAngle} Load # {EachFlgLoadNum(x2)}"
                    Dim FindOutputHeaderString_Subtitle As String = $"Load Combination # {FEALoadInfo.LoadNum}, {FEALoadInfo.LoadDesc_Long}"

                    SummaryOutput.AddHdr(TOCLevel + 1, FindOutputHeaderString, FindOutputHeaderString_Long, FindOutputHeaderString_Subtitle, EachFlgValue(x2), System.Windows.HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
                    SummaryOutput.AddLine(WorksheetName, Nothing, System.Windows.HorizontalAlignment.Center, 12, General.HTMLFontStyle.Regular)
                    SummaryOutput.AddBlank()
                    SummaryOutput.Add(EachFlgOutput(x2))
                Next
            End If

            ' Results are registered under the trimmed riser name plus the flange number, for
            ' example "R1|StrucFlg # 2".
            WorstCase.CheckOut($"{Riser.Name.Trim}|StrucFlg # {x + 1}", CheckOut)


        Next
        Dim AnalysisOutput As New ClsOutput_Collection
        Dim MaxStressCheck As String = "NEUTRAL"
        ' With no flanges the result stays NEUTRAL with an empty output.
        If Me.Count > 0 Then
            MaxStressCheck = If(CheckColl.Max > 1, "FAIL", "PASS")
            If LiftAnal Then
                AnalysisOutput.AddHdr(TOCLevel,
                                      $"{RiserName()}Structural Flange Analysis, Lift Angle = {FEA.Config.RiserAngle} Deg",
                                      $"{RiserName()}Structural Flange Analysis, Angle = {FEA.Config.RiserAngle} Deg",
                                      "", MaxStressCheck, System.Windows.HorizontalAlignment.Left, Nothing, 12, General.HTMLFontStyle.BoldUnderline)
            Else
                AnalysisOutput.AddHdr(TOCLevel,
                                      $"{RiserName()}Structural Flange Analysis",
                                      $"{RiserName()}Structural Flange Analysis",
                                      "", MaxStressCheck, System.Windows.HorizontalAlignment.Left, Nothing, 12, General.HTMLFontStyle.BoldUnderline)
            End If
            AnalysisOutput.AddBlank()
            AnalysisOutput.Add(SummaryOutput)
        End If
        Return New OutputResult(AnalysisOutput, MaxStressCheck)

    End Function
#End Region


#Region "Management"
    Protected Overrides Sub InsertItem(index As Integer, item As ClsStrucFlange)
        ' Without a riser the item is dropped silently, because the material and default steps
        ' below depend on it.
        If Me.Riser Is Nothing Then Exit Sub
        item.RisMatls = Riser.RisMatls
        ' An outside diameter of zero within 0.01 in marks the flange as unset, so NewFlange fills
        ' in its defaults.
        If IsMatch(item.FlangeOD.Inches, 0, 0.01) Then
            item.NewFlange()
        End If
        ' A flange added with zero yield strength receives a cloned copy of the last flange's
        ' material, so edits to one do not affect the other.
        If Me.Count > 0 And IsMatch(item.Material.Hot_Fy, 0, 0.01) Then item.Material = Me(Me.Count - 1).Material.Clone
        MyBase.InsertItem(index, item)
    End Sub

#End Region

#Region "Validation"
    Public Overrides Sub Validate()
        ' Each flange is compared with the next one through Validate2Items, and the save state is
        ' then refreshed.
        ElevationHelper.ValidateListNext(Me, "Elevation", AddressOf Validate2Items)

        RaisePropertyChanged("SaveEnabled")
        RaisePropertyChanged("SaveToolTips")
    End Sub
    Private Sub Validate2Items(Current As ClsStrucFlange, Other As ClsStrucFlange, propertyName As String)
        ' The clearance is the sum of both flanges' Tf, Twi and Hg in feet. With 0.1, 0.05 and 0.5
        ' ft on each flange it is 1.3 ft, so flanges at 50 and 49 ft clash, and the lower one is
        ' told to stay at or below 48.7 ft.
        Dim Tolerance = Current.Tf.Feet + Current.Twi.Feet + Current.Hg.Feet + Other.Tf.Feet + Other.Twi.Feet + Other.Hg.Feet
        If IsMatch(Current.Elevation, Other.Elevation, Tolerance) Then
            Other.AddCollectionError(propertyName, $"This flange elevation must be <= {PublicUnits.Unit.Length.Ft_m_3places.SendStrToForm(Current.Elevation - Tolerance, True, False)} to avoid interference with the flange above", Severity.Error)
        End If
    End Sub

#End Region

End Class

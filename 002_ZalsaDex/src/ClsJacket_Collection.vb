' Holds the jacket entries of a stack and turns them into weight results and an input table.
' Validate checks that jacket elevation ranges overlap correctly, then tells bound views to
' refresh their save state. WeightDetails walks the riser elements between each jacket's top and
' bottom elevations and builds distributed dead loads, a weighted centre of gravity and a report
' table. InputEcho lists the stored inputs, shown with the reference elevation adjustment applied.
Imports ZalsaDex.Reports.Add

<Serializable>
Public Class ClsJacket_Collection
    Inherits StackAttachRangeDoubleCollection(Of ClsJacket)
    Implements IUserInputs, IInputEcho

    Public Sub New()
        MyBase.New

        Me.Header = "Jacket"
        Me.StackAttachLoadType = "Uniform"
        Me.Layer = "Jacket"
        Me.EditWindowWidth = 700
        Me.EditWindowHeight = 500
        Me.FileIOKey = "_Jacket_"
    End Sub

    ''' <summary>
    ''' The property-change notices come after the overlap check so the save state is re-read from
    ''' the checked data.
    ''' </summary>
    Public Overrides Sub Validate()
        ElevationHelper.ValidateElevationsOverlap(Me, "jacket")
        RaisePropertyChanged(NameOf(SaveEnabled))
        RaisePropertyChanged(NameOf(SaveToolTips))
    End Sub

    'Weight
    Private ReadOnly Property RisElemsWt As ClsRisElem_Collection
        Get
            ' Null-conditional: with no parent this returns Nothing.
            Return Parent?.RisElemsWt
        End Get
    End Property

    Public Overrides Function WeightDetails(TOCLevel As Integer) As WeightDetails
        ' Weight and COG start at zero, so an empty collection returns this zero result with no
        ' table.
        Dim Wt_Out As New WeightDetails(LoadType, StackComponent, 0, 0, New ClsRisMembJointLoad_Collection(), New ClsOutput_Collection(), Nothing)
        If Me.Count > 0 Then
            ' Only jackets with TopElev above 0 and ElevBot at least 0 count. A zero bottom runs
            ' to the last riser element; otherwise the run stops one element above the bottom's
            ' found index. A negative BotJ drops the jacket.
            Dim Elem_OD = (From Inst In Me Where Inst.TopElev > 0 AndAlso Inst.ElevBot >= 0 'Jackets to include in WT above deck
                           Let TopJ = RisElemsWt.FindElevIndex(Inst.TopElev)
                           Let BotJ = If(Extensions.IsZero(Inst.ElevBot, 0.0001), RisElemsWt.Count - 1, RisElemsWt.FindElevIndex(Inst.ElevBot) - 1)
                           Where BotJ >= 0
                           From jj In Enumerable.Range(TopJ, BotJ - TopJ + 1)
                           Let RE = RisElemsWt(jj)
                           Let ElTop = Units.Elevation.From.Feet(RE.Elevation)
                           Let ElBot = RisElemsWt.ElBot(RE)
                           Let OD_Top = RE.OD
                           Let OD_Bot = If(Extensions.IsZero(ElBot, 0.0001), OD_Top, RisElemsWt(jj + 1).OD)
                           Let JacketOD = (OD_Top + OD_Bot) / 2 + 2 * Inst.Dist
                           Let WtUniJacket = 3.14159 * JacketOD * 1 * Inst.WtPerSurfArea
                           Let RisLen = ElTop.Feet - ElBot
                           Let WtJacket = WtUniJacket * RisLen
                           Select Inst, TopJ, BotJ, jj, RE, ElTop, ElBot, OD_Top, OD_Bot, JacketOD, WtUniJacket, RisLen, WtJacket, Elem_COG = (ElTop.Feet + ElBot) / 2).ToList
            'Sum Riser Elements
            For Each Elem In Elem_OD
                Wt_Out.Weight += Elem.WtJacket
                ' COG first collects weight times midpoint. The division below turns it into a
                ' weighted mean and is skipped when the total weight is zero.
                Wt_Out.COG += Elem.WtJacket * Elem.Elem_COG
                Wt_Out.MemberJointLoads.AddMembUni_lb_per_ft("Jacket", Elem.ElTop.Feet, Elem.ElBot, Elem.WtUniJacket, "Dead", Elem.WtUniJacket, "Jacket", True)
            Next
            If Wt_Out.Weight <> 0 Then Wt_Out.COG /= Wt_Out.Weight

            Dim Jacket_Wt = Elem_OD.Select(Function(e) e.WtJacket).Sum

            ' Top, COG and Weight get an extra total row ("Total", overall COG, summed weight).
            ' The other columns stay one entry shorter.
            With New ClsTableData(Elem_OD, TOCLevel, $"{Riser().RiserType}{StackComponent} [{LoadType}]", Nothing, "", True, True, True)
                .Cols.AddCol("Elev", "Top", Unit.Elevation.Places3, Elem_OD.Select(Function(e) e.ElTop.DisplayValueFormatted.ToString()).Concat({"Total"}).ToList)
                .Cols.AddDouble("Elev", "Bot", Unit.Elevation.Places3, Elem_OD.Select(Function(e) e.ElBot).ToList)
                .Cols.AddDouble("Elev", "COG", Unit.Elevation.Places3, Elem_OD.Select(Function(e) e.Elem_COG).Concat({Wt_Out.COG}).ToList)
                .Cols.AddDouble("Jacket", "OD", Unit.Length.Ft_m_3places, Elem_OD.Select(Function(e) e.JacketOD).ToList)
                .Cols.AddDouble("Lin Wt", "", Unit.Weight.LbPerFt_KgPerm, Elem_OD.Select(Function(e) e.WtUniJacket).ToList)
                .Cols.AddDouble("Weight", "", Unit.Weight.Lb_Kg.Places0, Elem_OD.Select(Function(e) e.WtJacket).Concat({Jacket_Wt}).ToList)
                Wt_Out.WeightTable.Add(.Output(Nothing, True))
            End With
        End If
        Return Wt_Out
    End Function

    Public Overrides Function InputEcho(TOCLevel As Integer) As ClsOutput_Collection Implements IInputEcho.InputEcho
        Delete_Zeros()

        Dim Output As New ClsTableData(Me, TOCLevel, $"{Riser().RiserType}Jacket", Nothing, "", False, True, True)
        ' Displayed elevations are shifted by RefElevs.Elev_Adj. The stored values are not
        ' changed.
        Output.Cols.AddDouble("El Top", "", Unit.Elevation.Places3, Me.Select(Function(x) x.TopElev + RefElevs.Elev_Adj))
        Output.Cols.AddDouble("El Bot", "", Unit.Elevation.Places3, Me.Select(Function(x) x.ElevBot + RefElevs.Elev_Adj))
        Output.Cols.AddDouble("Dist", "", Unit.Length.Ft_m_3places, Me.Select(Function(x) x.Dist))
        Output.Cols.AddDouble("Wt", "", Unit.Weight.LbPerFt2_KgPerm2, Me.Select(Function(x) x.WtPerSurfArea))
        Return Output.Output(Nothing, True)
    End Function

    Private Function FindMaxDist(Elev As Double) As Double
        ' Returns the largest Dist among jackets whose range contains Elev, ends included, times
        ' 12. With no match it returns 0. For example, matches with Dist 0.5 and 0.25 give 6.
        Return Extensions.MaxAtLeast(Me.Where(Function(x) Elev >= x.ElevBot And Elev <= x.TopElev), Function(x) x.Dist, 0) * 12
    End Function

End Class

<Serializable> Public Class ClsCone_Collection
  Inherits ParentCollection(Of ClsCone)

  ''' <summary>Default constructor</summary>
  Public Sub New()
    'does nothing
  End Sub

  ''' <summary>Method to get the intermediate elevations along all cones</summary>
  ''' <param name="Diameters">ClsDiameter_Collection - associated Diameters object</param>
  Public Function List_Elev(ByVal Diameters As ClsDiameter_Collection) As List(Of System.Double)
    ' Returns only interior points. Each cone's span is split into Diameters.ConeNumElems equal
    ' parts and both ends are left out. For example, bottom 10, top 20 and 4 segments give 12.5,
    ' 15 and 17.5.
    Dim bList As New List(Of Double)
    Dim SumOfSegments As Integer = Diameters.ConeNumElems
    Dim Delta As Double
    Dim Elev As Double

    For Each Cone In Me
      Delta = (Cone.Elev_Top - Cone.Elev_Bot) / SumOfSegments
      'store new dist along pipe at regular intervals
      If Delta > 0.0# Then
        ' With one segment or fewer this loop never runs, so that cone adds nothing.
        For i As Integer = 1 To SumOfSegments - 1
          Elev = Cone.Elev_Bot + Delta * i
          bList.Add(Elev)
        Next i
      End If
    Next Cone
    Return bList
  End Function

  ''' <summary>Analyzes a cone</summary>
  ''' <param name="FEA">ClsRisFEA - object containing the FEA instance attributes</param>
  ''' <param name="LiftAnal">Boolean - flag indicating if lift analysis or storage analysis</param>
  ''' <returns>List of utilization ratios, used for tracking max utilization ratio for each check </returns>
  Public Function Cone_analysis(ByVal TOCLevel As Integer, ByVal FEA As ClsRisFEA, ByVal LoadCombos As ClsLoadCombo_Collection, ByVal LiftAnal As Boolean, ByRef CheckOut As ClsCheckOutput_Collection) As OutputResult
    Dim Output = New ClsOutput_Collection
    Dim URList As New List(Of Double)
    ' The riser name is used as a prefix on every heading and CheckOut key below.
    Dim Riser = Parents.FindParent(Of ClsRiser)(Me)

    'loop thru each user defined Cone
    For ConeNum As Integer = 0 To Me.Count - 1
      Dim Cone = Me(ConeNum)
      Dim ConeResults As New List(Of ClsOutput_Collection)
      Dim URs As New List(Of Double)
      'loop thru each load case
      For LoadNum As Integer = 0 To FEA.LoadInfo.Count - 1
        Dim LoadInfo = FEA.LoadInfo(LoadNum)
        Dim ELoadNum = LoadInfo.LoadNum
        Dim UseLC = LoadCombos.CheckStress(LoadInfo.LoadNum)
        'Do the analysis only if it is not a primary load and it has a stress combo
        If Not LoadInfo.PrimaryLoad And UseLC Then

          'query FEA for forces at top
          Dim TopMembNum2 = FEA.Members.FindMembNum(FEA, enumMemberType.Cone, 0.0, Cone.Elev_Top, 0.0)
          Dim BotMembNum2 = FEA.Members.FindMembNum(FEA, enumMemberType.Cone, 0.0, Cone.Elev_Bot, 0.0)
          Dim ForcesTop = FEA.MemberEndForces.GetForces(TopMembNum2, enumMemberType.Cone, ELoadNum, 0)
          'query FEA for forces at bottom
          Dim ForcesBot = FEA.MemberEndForces.GetForces(BotMembNum2, enumMemberType.Cone, ELoadNum, 0)

          Dim OutputTmp = New ClsOutput_Collection
          '--------------------------------------------------------------------------------------------------------------
          'Run Analysis on Cone OBJECT
          Dim URTmp As Double
          Dim RetVal = Cone.Cone_Analysis(TOCLevel, FEA, LoadCombos.ASD, ForcesTop, ForcesBot, URTmp)
          Dim Check As String
          ' A UR of exactly 1.0 still passes. Only values above 1.0 fail.
          Check = If(URTmp > 1.0#, "FAIL", "PASS")
          Dim ConeName As String
          Dim HeadingShort As String
          Dim HeadingLong As String
          If LiftAnal Then
            ConeName = $"{Riser.Name}Cone # " & (ConeNum + 1).ToString & ", Lift Angle = " & FEA.Config.RiserAngle.ToString & " Deg"
            HeadingShort = $"{Riser.Name}Cone Analysis per API RP 2A-WSD: Elev " & PublicUnits.Unit.Elevation.Places3.SendStrToForm(Cone.Elev_Top, True, True) & " to " & PublicUnits.Unit.Elevation.Places3.SendStrToForm(Cone.Elev_Bot, True, True) & ", Lift Angle = " & FEA.Config.RiserAngle.ToString & " Deg"
            HeadingLong = "Load Combination # " & LoadInfo.LoadNum.ToString & ", " & LoadInfo.LoadDesc_Long
          Else
            ConeName = $"{Riser.Name}Cone # " & (ConeNum + 1).ToString & ", Load # " & ELoadNum.ToString
            HeadingShort = $"{Riser.Name}Cone Analysis per API RP 2A-WSD: Elev " & PublicUnits.Unit.Elevation.Places3.SendStrToForm(Cone.Elev_Top, True, True) & " to " & PublicUnits.Unit.Elevation.Places3.SendStrToForm(Cone.Elev_Bot, True, True) & ", Load # " & LoadInfo.LoadNum.ToString
            HeadingLong = "Load Combination # " & LoadInfo.LoadNum.ToString & ", " & LoadInfo.LoadDesc_Long
          End If

          'RESULTS: concatenate the results because they are expecting a list of output
          OutputTmp.AddBlank()
          OutputTmp.AddHdr(TOCLevel + 1, ConeName, HeadingShort, HeadingLong, Check, System.Windows.HorizontalAlignment.Center, Nothing, 12.0, General.HTMLFontStyle.Bold)
          OutputTmp.Add(RetVal.Output)   '<---- detailed output
          'keep track of detailed results for each load case, so the governing case can be displayed
          ConeResults.Add(OutputTmp)
          URs.Add(URTmp)
        End If 'done doing analysis on this load case
      Next LoadNum 'Get next LoadCase

      'get the maximum UR from all the load cases
      Dim URMax = If(URs.Count > 0, URs.Max, 0.0#)
      ' URList gets one entry per cone, in cone order.
      URList.Add(URMax) 'add to the list of Check results for this PipePart

      'store the checks here
      CheckOut.Add($"{Riser.Name.Trim}|Cone # " & (ConeNum + 1).ToString & " UR", URMax)

      'concatenate the results for only the max load case
      For LoadNum As Integer = 0 To ConeResults.Count - 1
        ' If StackSys, Codes or CurrentStress is Nothing, the condition is treated as False and
        ' only the governing case is listed.
        If StackSys?.Codes?.CurrentStress?.IsDetailedOutput Then 'TRUE = Detailed output, so list all load cases, not just governing
          Output.Add(ConeResults(LoadNum)) 'add to the overall ConeCollection level output object
        Else
          'does the current UR equals the max UR? (approx. equal)
          If URs(LoadNum).IsEqual(URMax, 0.01) Then
            Output.Add(ConeResults(LoadNum))  '<---- summary output
            Exit For
          End If 'IF CURRENT UR EQ MAX UR
        End If
      Next LoadNum

    Next ConeNum 'Get next Cone

    'The overall Maximum ratio and the check results are conditionally displayed in the calling Sub (displays the most conservative result.. THIS IS AN ARBITRARY DECISION
    Dim OverallCheck As OutputResult 'return result consisting of output collection and check output
    Dim OverallOutput = New ClsOutput_Collection
    Dim Check2 As String
    ' An empty collection reports "NEUTRAL" with an empty output and no header.
    If Count > 0 Then
      ' The overall check fails if any single cone's governing UR is above 1.0.
      Check2 = If(URList.Max > 1.0#, "FAIL", "PASS")
      'add title at Cone level...Note: the Cone Name is hardcoded here because the user should not change this
      If LiftAnal Then
        OverallOutput.AddHdr(TOCLevel, $"{Riser.Name}Conical Transition Analysis, Angle = {FEA.Config.RiserAngle} Deg", $"{Riser.Name}Conical Transition Analysis, Angle = {FEA.Config.RiserAngle} Deg", "", Check2, System.Windows.HorizontalAlignment.Left, Nothing, 12.0, General.HTMLFontStyle.BoldUnderline)
      Else
        OverallOutput.AddHdr(TOCLevel, $"{Riser.Name}Conical Transition Analysis", $"{Riser.Name}Conical Transition Analysis", "", Check2, System.Windows.HorizontalAlignment.Left, Nothing, 12.0, General.HTMLFontStyle.BoldUnderline)
      End If
      OverallOutput.AddBlank()
      'Send the detailed output of the governing load case (previously extracted above)
      OverallOutput.Add(Output)
    Else
      Check2 = "NEUTRAL"
    End If 'Is the new object collection count > 0

    OverallCheck = New OutputResult(OverallOutput, Check2)
    Return OverallCheck

  End Function 'Cone_analysis

End Class 'ClsCone_Collection

' Keeps one worst-case check result per description and reports on them. Each Add* method builds a
' ClsWorstCase and looks for an existing entry with the same description through
' FindWorstCaseDescription. It appends the new entry when none exists and overwrites that slot
' when the new value scores worse, so the collection holds a running worst value per description.
' FindWorstCase, FindMaxRatio_for_LC, Result and Controlling turn entries into unity ratios and
' load numbers by WorstType, and Summarize_Worst_by_Desc feeds Create_Table. The WorstType strings
' written by the Add* methods must match the strings the scoring Select Case blocks test.
#Region "Imports"

Imports System.Windows
Imports ZalsaDex.Reports.Add

#End Region

''' <summary>
''' Items are ClsWorstCase objects kept in insertion order. Lookups by description always return the
''' first match, so the Add* methods assume at most one entry per description.
''' </summary>
<Serializable> Public Class ClsWorstCase_Collection
  Inherits WPFNotificationsCollectionBase(Of ClsWorstCase)
  Implements IUserInputs

  ''' <summary>
  ''' Appends every entry of the other collection with no worst-case comparison. This can leave
  ''' several entries with one description, and only the first of them is seen by
  ''' FindWorstCaseDescription and FindWorst_LoadNum.
  ''' </summary>
  Public Overloads Sub Add(WorstCase_Col As ClsWorstCase_Collection)

    For Each WC As ClsWorstCase In WorstCase_Col
      Add(WC)
    Next
  End Sub

  ''' <summary>
  ''' With SummarizeWorstByDesc set, each incoming entry is merged through the Add* method matching
  ''' its WorstType, so only worse values replace existing ones. Entries of type "Boolean" or any
  ''' unlisted type are dropped on this path.
  ''' </summary>
  Public Overloads Sub Add(WorstCase_Col As ClsWorstCase_Collection, SummarizeWorstByDesc As Boolean)

    For Each WC As ClsWorstCase In WorstCase_Col
      If SummarizeWorstByDesc Then
        Select Case WC.WorstType
          Case "Maximum Stress"
            ' Tooltip items and LoadDesc are not passed on here. LoadCaseDependent is forced to
            ' True rather than copied from WC.
            AddMaxStress(WC.Description, WC.Value_Act, WC.Value_Reqd, WC.UnitType, WC.LoadNum, WC.Hot,
                         WC.Corroded, WC.Direction, True)
          Case "Maximum Force"
            ' AddMaxForce stores its entries as "Maximum Stress", so entries made by it come back
            ' through the branch above.
            AddMaxForce(WC.Description, WC.Value_Act, WC.Value_Reqd, WC.UnitType, WC.LoadNum, WC.Hot,
                        WC.Corroded, WC.Direction, "")
          Case "Ratio"
            ' Only the primary ratio is merged here. Value_Act_Secondary and Override_Pass keep
            ' AddRatio's defaults of 0 and False.
            AddRatio(WC.Description, WC.Value_Act, WC.Value_Reqd, WC.LoadNum, WC.Hot,
                     WC.Corroded, WC.Direction)
          Case "Maximum Dimension"
            AddMaxDim(WC.Description, WC.Value_Act, WC.Value_Reqd, WC.UnitType, WC.LoadNum, WC.Hot,
                      WC.Corroded, WC.Direction)
          Case "Minimum Dimension"
            AddMinDim(WC.Description, WC.Value_Act, WC.Value_Reqd, WC.UnitType, WC.LoadNum, WC.Hot,
                      WC.Corroded, WC.Direction, True)
          Case "Minimum Capacity"
            AddMinCap(WC.Description, WC.Value_Act, WC.Value_Reqd, WC.UnitType, WC.LoadNum, WC.Hot,
                      WC.Corroded, WC.Direction)
        End Select
      Else
        Add(WC)
      End If
    Next
  End Sub

  ''' <summary>
  ''' Stores a pass/fail flag as WorstType "Boolean" and always appends, with no description lookup.
  ''' FindWorstCase and FindMaxRatio_for_LC give such entries no score.
  ''' </summary>
  Private Sub AddBoolean(Description As String, Value_Boolean As Boolean, Optional LoadNum As Integer = 1, Optional Hot As Boolean = False, Optional Corroded As Boolean = False, Optional Direction As Integer = 0)

    Add(New ClsWorstCase With {
          .Description = Description,
          .Value_Boolean = Value_Boolean,
          .LoadNum = LoadNum,
          .Hot = Hot,
          .Corroded = Corroded,
          .Direction = Direction,
          .WorstType = "Boolean"
        })
  End Sub

  ''' <summary>
  ''' Higher Value_Actual is worse. Value_Reqd is kept only for scoring and display, and plays no
  ''' part in deciding replacement.
  ''' </summary>
  Public Sub AddMaxStress(Description As String, Value_Actual As Double, Value_Reqd As Double, Unit As ClsUnit, Optional LoadNum As Integer = 1, Optional Hot As Boolean = False, Optional Corroded As Boolean = False, Optional Direction As Integer = 0, Optional LoadCaseDependent As Boolean = True, Optional LoadDesc As String = "", Optional ActualToolTipItems As IEnumerable = Nothing, Optional RequiredToolTipItems As IEnumerable = Nothing)

    'Add worst case value if appropriate
    Dim NewWorst As New ClsWorstCase
    With NewWorst
      .Description = Description
      .Value_Act = Value_Actual
      .Value_Reqd = Value_Reqd
      .LoadNum = LoadNum
      .Hot = Hot
      .Corroded = Corroded
      .Direction = Direction
      .WorstType = "Maximum Stress"
      .UnitType = Unit
      .LoadCaseDependent = LoadCaseDependent
      .LoadDesc = LoadDesc 'Used for Output Data;
      .ActualToolTipItems = ActualToolTipItems
      .RequiredToolTipItems = RequiredToolTipItems
    End With

    Dim WC_Index As Integer
    Dim WC As ClsWorstCase = FindWorstCaseDescription(Description, WC_Index)

    ' The first entry for a description is always stored. After that, a later value replaces it
    ' only when it is higher by more than the 0.0001 tolerance, so ties keep the earlier load
    ' case.
    If (WC IsNot Nothing) AndAlso IsWorse(Value_Actual, WC.Value_Act) Then Item(WC_Index) = NewWorst _
    Else If WC Is Nothing Then Add(NewWorst)

    ' Validate runs on the new object even when it was not stored because the existing entry was
    ' worse.
    NewWorst.Validate()
  End Sub
  ''' <summary>
  ''' Same running-maximum rule as AddMaxStress, on force values. LoadCaseDependent and tooltip
  ''' items are not set here.
  ''' </summary>
  Public Sub AddMaxForce(Description As String,
                         Value_ActualForce As Double, Value_AllowForce As Double, Unit As ClsUnit,
                         Optional LoadNum As Integer = 1, Optional Hot As Boolean = False,
                         Optional Corroded As Boolean = False, Optional Direction As Integer = 0, Optional LoadDesc As String = "")

    'Add worst case value if appropriate
    Dim NewWorst As New ClsWorstCase

    With NewWorst
      .Description = Description
      .Value_Act = Value_ActualForce
      .Value_Reqd = Value_AllowForce
      .LoadNum = LoadNum
      .Hot = Hot
      .Corroded = Corroded
      .Direction = Direction
      ' Force checks are tagged "Maximum Stress", so FindWorstCase and FindMaxRatio_for_LC score
      ' them as actual over allowed force.
      .WorstType = "Maximum Stress"
      .UnitType = Unit
      .LoadDesc = LoadDesc 'Used for Output Data;
    End With

    Dim WC_Index As Integer
    Dim WC As ClsWorstCase = FindWorstCaseDescription(Description, WC_Index)

    If Not (WC Is Nothing) AndAlso (IsWorse(Value_ActualForce, WC.Value_Act)) Then Item(WC_Index) = NewWorst _
     Else If WC Is Nothing Then Add(NewWorst)
  End Sub

  ''' <summary>
  ''' Ratio entries are ranked first by Value_Ratio, then by Value_Ratio_Secondary when the primary
  ''' ratios tie within 0.0001.
  ''' </summary>
  Public Sub AddRatio(Description As String, Value_Ratio As Double, Value_MaxRatio As Double,
                      Optional LoadNum As Integer = 1, Optional Hot As Boolean = False,
                      Optional Corroded As Boolean = False, Optional Direction As Integer = 0,
                      Optional Value_Ratio_Secondary As Double = 0, Optional Override_Pass As Boolean = False, Optional LoadDesc As String = "",
                      Optional ActualToolTipItems As IEnumerable = Nothing, Optional RequiredToolTipItems As IEnumerable = Nothing)

    'Add worst case value if appropriate
    Dim NewWorst As New ClsWorstCase
    With NewWorst
      .Description = Description
      .Value_Act = Value_Ratio
      .Value_Reqd = Value_MaxRatio
      .LoadNum = LoadNum
      .Hot = Hot
      .Corroded = Corroded
      .Direction = Direction
      .WorstType = "Ratio"
      ' The unit is fixed to a three-place unity ratio, which is why this method takes no Unit
      ' argument.
      .UnitType = Unit.Unity.Places3
      .Value_Act_Secondary = Value_Ratio_Secondary
      .Override_Pass = Override_Pass
      .LoadDesc = LoadDesc 'Used for Output Data;
      .ActualToolTipItems = ActualToolTipItems
      .RequiredToolTipItems = RequiredToolTipItems
    End With

    Dim WC_Index As Integer
    Dim WC As ClsWorstCase = FindWorstCaseDescription(Description, WC_Index)

    If (WC IsNot Nothing) Then
      ' Example with a stored 0.80: a new 0.85 replaces it here, while a new 0.80005 falls into
      ' the tie branch below.
      If (Value_Ratio > WC.Value_Act) AndAlso IsNotEqual(Value_Ratio, WC.Value_Act, 0.0001) Then
        Item(WC_Index) = NewWorst
      ElseIf IsEqual(Value_Ratio, WC.Value_Act, 0.0001) Then
        ' On a tie, a larger secondary ratio (beyond 0.0001) wins. Here it is the new one.
        If (Value_Ratio_Secondary > WC.Value_Act_Secondary) And IsNotEqual(Value_Ratio_Secondary, WC.Value_Act_Secondary, 0.0001) Then
          Item(WC_Index) = NewWorst
        Else
          ' When neither ratio wins, the entry is still replaced if any entry in the whole
          ' collection, not only the matched one, has this load number.
          If (Me.Any(Function(IWC) IWC.LoadNum = LoadNum)) Then
            Item(WC_Index) = NewWorst
          End If
        End If
      End If
    Else
      Add(NewWorst)
    End If
  End Sub

  ''' <summary>
  ''' The required value is fixed at 1 and the unit is the ±10 unity type. Replacement follows the
  ''' same higher-is-worse rule as AddMaxStress.
  ''' </summary>
  Public Sub AddRatioPlusMinus10(Description As String, Value_Ratio As Double, Optional LoadNum As Integer = 1, Optional Hot As Boolean = False, Optional Corroded As Boolean = False, Optional Direction As Integer = 0, Optional ActualToolTipItems As IEnumerable = Nothing, Optional RequiredToolTipItems As IEnumerable = Nothing)

    'Add worst case value if appropriate
    Dim NewWorst As New ClsWorstCase
    With NewWorst
      .Description = Description
      .Value_Act = Value_Ratio
      .Value_Reqd = 1
      .LoadNum = LoadNum
      .Hot = Hot
      .Corroded = Corroded
      .Direction = Direction
      .WorstType = "Ratio"
      .UnitType = Unit.Unity.PlusOrMinus10
      .ActualToolTipItems = ActualToolTipItems
      .RequiredToolTipItems = RequiredToolTipItems
    End With

    Dim WC_Index As Integer
    Dim WC As ClsWorstCase = FindWorstCaseDescription(Description, WC_Index)

    If (WC IsNot Nothing) AndAlso IsWorse(Value_Ratio, WC.Value_Act) Then Item(WC_Index) = NewWorst _
    Else If WC Is Nothing Then Add(NewWorst)
  End Sub

  ''' <summary>
  ''' True only when CurrentValue is above CurrentWorst and IsNotEqual reports them apart at
  ''' tolerance 0.0001. Example: 1.00005 against 1.0 is not worse.
  ''' </summary>
  Private Function IsWorse(CurrentValue As Double, CurrentWorst As Double) As Boolean
    Return IsNotEqual(CurrentValue, CurrentWorst, 0.0001) AndAlso CurrentValue > CurrentWorst
  End Function

  ''' <summary>
  ''' Same as AddRatioPlusMinus10, but stored with the ±05 unity unit type.
  ''' </summary>
  Public Sub AddRatioPlusMinus05(Description As String, Value_Ratio As Double, Optional LoadNum As Integer = 1, Optional Hot As Boolean = False, Optional Corroded As Boolean = False, Optional Direction As Integer = 0, Optional ActualToolTipItems As IEnumerable = Nothing, Optional RequiredToolTipItems As IEnumerable = Nothing)

    'Add worst case value if appropriate
    Dim NewWorst As New ClsWorstCase
    With NewWorst
      .Description = Description
      .Value_Act = Value_Ratio
      .Value_Reqd = 1
      .LoadNum = LoadNum
      .Hot = Hot
      .Corroded = Corroded
      .Direction = Direction
      .WorstType = "Ratio"
      .UnitType = Unit.Unity.PlusOrMinus05
      .ActualToolTipItems = ActualToolTipItems
      .RequiredToolTipItems = RequiredToolTipItems
    End With

    Dim WC_Index As Integer
    Dim WC As ClsWorstCase = FindWorstCaseDescription(Description, WC_Index)

    If (WC IsNot Nothing) AndAlso IsWorse(Value_Ratio, WC.Value_Act) Then Item(WC_Index) = NewWorst _
    Else If WC Is Nothing Then Add(NewWorst)
  End Sub

  ''' <summary>
  ''' For a minimum dimension, a smaller actual is worse, so entries are compared on
  ''' required/actual.
  ''' </summary>
  Public Sub AddMinDim(Description As String, Value_Actual As Double, Value_ReqdMin As Double, Unit As ClsUnit,
                       Optional LoadNum As Integer = 1, Optional Hot As Boolean = False, Optional Corroded As Boolean = False, Optional Direction As Integer = 0,
                       Optional _LoadCaseDependent As Boolean = True, Optional LoadDesc As String = "",
                       Optional ActualToolTipItems As IEnumerable = Nothing, Optional RequiredToolTipItems As IEnumerable = Nothing)

    'Add worst case value if appropriate
    Dim NewWorst As New ClsWorstCase
    With NewWorst
      .Description = Description
      .Value_Act = Value_Actual
      .Value_Reqd = Value_ReqdMin
      .LoadNum = LoadNum
      .Hot = Hot
      .Corroded = Corroded
      .Direction = Direction
      .WorstType = "Minimum Dimension"
      .UnitType = Unit
      .LoadCaseDependent = _LoadCaseDependent
      .LoadDesc = LoadDesc 'Used for Output Data;
      .ActualToolTipItems = ActualToolTipItems
      .RequiredToolTipItems = RequiredToolTipItems
    End With

    Dim WC_Index As Integer
    Dim WC As ClsWorstCase = FindWorstCaseDescription(Description, WC_Index)

    ' Example: required 10 with actual 8 scores 1.25. This replaces a stored required 10 with
    ' actual 9, which scores about 1.11. A zero actual makes the Double division produce Infinity
    ' or NaN, not an exception.
    If (WC IsNot Nothing) AndAlso IsWorse(Value_ReqdMin / Value_Actual, WC.Value_Reqd / WC.Value_Act) Then Item(WC_Index) = NewWorst _
       Else If WC Is Nothing Then Add(NewWorst)
  End Sub

  ''' <summary>
  ''' Higher actual dimension is worse. Value_ReqdMax is stored for scoring and display only.
  ''' </summary>
  Public Sub AddMaxDim(Description As String,
                       Value_Actual As Double, Value_ReqdMax As Double, Unit As ClsUnit,
                       Optional LoadNum As Integer = 1, Optional Hot As Boolean = False, Optional Corroded As Boolean = False, Optional Direction As Integer = 0,
                       Optional ActualToolTipItems As IEnumerable = Nothing, Optional RequiredToolTipItems As IEnumerable = Nothing)

    Dim NewWorst As New ClsWorstCase
    With NewWorst
      .Description = Description
      .Value_Act = Value_Actual
      .Value_Reqd = Value_ReqdMax
      .LoadNum = LoadNum
      .Hot = Hot
      .Corroded = Corroded
      .Direction = Direction
      .WorstType = "Maximum Dimension"
      .UnitType = Unit
      .ActualToolTipItems = ActualToolTipItems
      .RequiredToolTipItems = RequiredToolTipItems
    End With

    Dim WC_Index As Integer
    Dim WC As ClsWorstCase = FindWorstCaseDescription(Description, WC_Index)
    'If WC is worse, replace it with NewWorst; if there is no WC, add NewWorst to collection.
    If (WC IsNot Nothing) AndAlso (IsWorse(Value_Actual, WC.Value_Act)) Then Item(WC_Index) = NewWorst _
     Else If WC Is Nothing Then Add(NewWorst)
  End Sub

  ''' <summary>
  ''' Compared on the actual value alone, higher being worse. FindWorstCase scores it as
  ''' actual/required, the same way as stress.
  ''' </summary>
  Public Sub AddMinCap(Description As String, Value_Actual As Double, Value_ReqdCap As Double, Unit As ClsUnit,
                       Optional LoadNum As Integer = 1, Optional Hot As Boolean = False, Optional Corroded As Boolean = False, Optional Direction As Integer = 0,
                       Optional ActualToolTipItems As IEnumerable = Nothing, Optional RequiredToolTipItems As IEnumerable = Nothing)

    Dim NewWorst As New ClsWorstCase
    With NewWorst
      .Description = Description
      .Value_Act = Value_Actual
      .Value_Reqd = Value_ReqdCap
      .LoadNum = LoadNum
      .Hot = Hot
      .Corroded = Corroded
      .Direction = Direction
      .WorstType = "Minimum Capacity"
      .UnitType = Unit
      .ActualToolTipItems = ActualToolTipItems
      .RequiredToolTipItems = RequiredToolTipItems
    End With

    Dim WC_Index As Integer
    Dim WC As ClsWorstCase = FindWorstCaseDescription(Description, WC_Index)

    If (WC IsNot Nothing) AndAlso (IsWorse(Value_Actual, WC.Value_Act)) Then Item(WC_Index) = NewWorst _
     Else If WC Is Nothing Then Add(NewWorst)
  End Sub

  ''' <summary>
  ''' Linear scan for the first entry whose description equals Desc exactly. Index is written only
  ''' on a hit, so callers must test the returned object for Nothing rather than trust Index.
  ''' </summary>
  Private Function FindWorstCaseDescription(Desc As String, ByRef Index As Integer) As ClsWorstCase
    For iWorstCase As Integer = 0 To Count - 1 'IWC  = individual worstcase
      Dim IWC As ClsWorstCase = Item(iWorstCase)

      With IWC
        If .Description = Desc Then
          Index = iWorstCase
          Return IWC
        End If
      End With
    Next
    Return Nothing
  End Function

  ''' <summary>
  ''' Public form for callers that need only the entry, not its position.
  ''' </summary>
  Public Function FindWorstCaseDescription(Desc As String) As ClsWorstCase
    Dim Index As Integer
    FindWorstCaseDescription = FindWorstCaseDescription(Desc, Index)
  End Function

  ''' <summary>
  ''' Falls back to 0.0 when FindWorstCase returns Nothing, for example on an empty collection.
  ''' </summary>
  Public Function FindMaxRatio() As Double
    FindMaxRatio = If(FindWorstCase()?.Ratio(), 0.0)
  End Function

  Public Function FindWorstCase() As ClsWorstCase

    ' A lone entry is returned whatever its type or Override_Pass, even when the loop below would
    ' have skipped it.
    If Count = 1 Then Return Item(0)

    'Get Worst Case or maximum ratio
    Dim MaxRatio As Double = -1
    Dim WC As ClsWorstCase = Nothing

    For iWorstCase As Integer = 0 To Count - 1
      Dim IWC As ClsWorstCase = Item(iWorstCase) 'IWC  = individual worstcase

      With IWC
        ' "Maximum Dimension" and "Boolean" entries have no case here, so a collection holding
        ' only those returns Nothing. On equal scores the earlier entry stays, because the test is
        ' strict greater-than.
        Select Case .WorstType
          Case "Ratio"
            ' Ratio entries flagged Override_Pass are left out of the search.
            If (.Value_Act > MaxRatio) AndAlso Not .Override_Pass Then
              MaxRatio = .Value_Act
              WC = IWC
            End If
          Case "Maximum Stress"
            ' Value_Act and Value_Reqd are Doubles, so a zero Value_Reqd yields Infinity or NaN
            ' instead of throwing.
            If (.Value_Act / .Value_Reqd) > MaxRatio Then
              MaxRatio = .Value_Act / .Value_Reqd
              WC = IWC
            End If
          Case "Minimum Dimension"
            If (.Value_Reqd / .Value_Act) > MaxRatio Then
              MaxRatio = .Value_Reqd / .Value_Act
              WC = IWC
            End If
          Case "Minimum Capacity"
            If (.Value_Act / .Value_Reqd) > MaxRatio Then
              MaxRatio = .Value_Act / .Value_Reqd
              WC = IWC
            End If
        End Select
      End With
    Next
    Return WC
  End Function

  ''' <summary>
  ''' Uses the same scoring as FindWorstCase, but only over entries with this load number and
  ''' without the Override_Pass skip. The result starts at 0, so it is never negative, and it is 0
  ''' when no entry matches.
  ''' </summary>
  Public Function FindMaxRatio_for_LC(LoadNum As Integer) As Double

    FindMaxRatio_for_LC = 0
    'Get Maximum Ratio
    For iWorstCase As Integer = 0 To Count - 1
      Dim IWC As ClsWorstCase = Item(iWorstCase) 'IWC  = individual worstcase

      If LoadNum = IWC.LoadNum Then
        With IWC
          Select Case .WorstType
            Case "Ratio"
              If .Value_Act > FindMaxRatio_for_LC Then FindMaxRatio_for_LC = .Value_Act
            Case "Maximum Stress"
              If (.Value_Act / .Value_Reqd) > FindMaxRatio_for_LC _
            Then FindMaxRatio_for_LC = .Value_Act / .Value_Reqd
            Case "Minimum Dimension"
              If (.Value_Reqd / .Value_Act) > FindMaxRatio_for_LC _
            Then FindMaxRatio_for_LC = .Value_Reqd / .Value_Act
            Case "Minimum Capacity"
              If (.Value_Act / .Value_Reqd) > FindMaxRatio_for_LC _
            Then FindMaxRatio_for_LC = .Value_Act / .Value_Reqd
          End Select
        End With
      End If
    Next
  End Function

  Public Function Result(LoadNum As Integer) As String
    ' Only a ratio strictly above 1 fails. Exactly 1.0 gives "PASS".
    Return If(FindMaxRatio_for_LC(LoadNum) > 1, "FAIL", "PASS")
  End Function

  ''' <summary>
  ''' Returns the load number of the first entry with this description, or 0 when none matches.
  ''' </summary>
  Public Function FindWorst_LoadNum(Desc As String) As Integer
    For iWorstCase As Integer = 0 To Count - 1
      Dim IWC As ClsWorstCase = Item(iWorstCase) 'IWC  = individual worstcase

      With IWC
        If .Description = Desc Then
          Return .LoadNum
        End If
      End With
    Next
    Return 0
  End Function

  Public Function List_LoadNum() As IEnumerable(Of Integer)
    ' Gives the distinct load numbers of load-case-dependent entries in ascending order.
    ' Controlling treats the first of them as the load case that owns independent checks.
    Return Me.Where(Function(x) x.LoadCaseDependent).Select(Function(x) x.LoadNum).Distinct.OrderBy(Function(x) x)
  End Function

  ''' <summary>
  ''' Builds a comma-separated list of descriptions governed by the given load case. Example: A at
  ''' load 2, B at load 3 and C not load-dependent gives "A, C" for load 2 and "B" for load 3.
  ''' </summary>
  Public Function Controlling(LoadNum As Integer) As String
    Controlling = ""
    Dim LC_List = List_LoadNum()
    For Each WC As ClsWorstCase In Me
      Dim IsControling As Boolean = False
      Select Case WC.LoadCaseDependent
        Case True
          If (WC.LoadNum = LoadNum) Then IsControling = True
        Case False
          ' First throws on an empty sequence. Any entry that is not load-case-dependent therefore
          ' needs at least one dependent entry in the collection.
          If (IsMatch(LoadNum, LC_List.First, 0.01)) Then IsControling = True
      End Select
      If (IsControling) Then
        If (Controlling <> "") Then
          Controlling &= ", " & WC.Description
        Else
          Controlling = WC.Description
        End If
      End If
    Next
  End Function

  ''' <summary>
  ''' Collects descriptions in collection order through List_Add_Unique_Object, for
  ''' Summarize_Worst_by_Desc.
  ''' </summary>
  Private Function Desc_List() As List(Of Object)

    Desc_List = New List(Of Object)
    For iWorstCase As Integer = 0 To Count - 1
      Dim IWC As ClsWorstCase = Item(iWorstCase) 'IWC  = individual worstcase 
      With IWC
        Call List_Add_Unique_Object(Desc_List, .Description)
      End With
    Next
  End Function

  ''' <summary>
  ''' Builds a new collection with the first entry found for each description. Its base Add does no
  ''' worst-case comparison, so the entries go in as found.
  ''' </summary>
  Public Function Summarize_Worst_by_Desc() As ClsWorstCase_Collection

    'Get worst cases for each piece of connected equipment
    Summarize_Worst_by_Desc = New ClsWorstCase_Collection
    Dim DescList As List(Of Object) = Desc_List()
    Dim Index As Integer
    For iDesc As Integer = 0 To DescList.Count - 1
      Dim DescText As String = CStr(DescList(iDesc))
      ' Index is required by the private overload but its value is not used here.
      Summarize_Worst_by_Desc.Add(Me.FindWorstCaseDescription(DescText, Index))
    Next
  End Function

  ''' <summary>
  ''' Writes two outputs per entry under a key of component, description and field, joined by "|".
  ''' </summary>
  Public Sub CheckOut(ComponentDescription As String, Checkouts As ClsCheckOutput_Collection)
    For Each IWC As ClsWorstCase In Me
      ' A blank component description drops both the prefix and its separator, leaving "Desc|Load"
      ' and "Desc|UR".
      Dim TPC_child As String = $"{ComponentDescription}{If(IsBlank(ComponentDescription), "", "|")}{IWC.Description}"
      'Write Load Check Output
      Checkouts.Add($"{TPC_child}|Load", (IWC.LoadNum.ToString).Trim & ($" {IWC.LoadDesc}").Trim)

      'Write UR Check Output
      Checkouts.Add($"{TPC_child}|UR", Round_Precision(IWC.Ratio, 0.0001))
    Next
  End Sub

  ''' <summary>
  ''' Builds one table row per description from Summarize_Worst_by_Desc. Parallel lists are filled
  ''' in the same loop, so row i of every column belongs to the same entry.
  ''' </summary>
  Public Function Create_Table(TOCLevel As Integer, Optional TOCentry As String = "", Optional Title1 As String = Nothing, Optional Title2 As String = "", Optional Show_LoadNum As Boolean = False) As ClsTableData

    Dim WorstCase_Summary As ClsWorstCase_Collection = Summarize_Worst_by_Desc()
    Dim desc As New List(Of String)
    Dim Area As New List(Of String)
    Dim ResultPass As New List(Of String)
    Dim ActValue As New List(Of String)
    Dim ReqdValue As New List(Of String)
    Dim Ratio As New List(Of Double)
    Dim LoadNum As New List(Of Integer)

    For Each Item As ClsWorstCase In WorstCase_Summary
      desc.Add(Item.Description)
      Area.Add(Item.WorstType)
      ResultPass.Add(Item.Result)
      ' Actual and limit values are formatted through each entry's own unit. This lets rows with
      ' different units share a column as text.
      ActValue.Add(Item.UnitType.SendStrToForm(Item.Value_Act, True, False))
      ReqdValue.Add(Item.UnitType.SendStrToForm(Item.Value_Reqd, True, False))
      Ratio.Add(Item.Ratio)
      LoadNum.Add(Item.LoadNum)
    Next

    'Make Table
    Dim tabledata As New ClsTableData(Me, TOCLevel, TOCentry, Title1, Title2, False, True, True)
    tabledata.Cols.AddStrings(desc, "Description", "", HorizontalAlignment.Left)
    tabledata.Cols.AddStrings(Area, "Check Type", "", HorizontalAlignment.Left)
    ' The load-number column is added only on request, between the check type and the actual
    ' value.
    If Show_LoadNum Then tabledata.Cols.AddInteger(LoadNum, "Load", "Num")
    tabledata.Cols.AddStrings(ActValue, "Actual", "Value", HorizontalAlignment.Right)
    tabledata.Cols.AddStrings(ReqdValue, "Limit", "Value", HorizontalAlignment.Right)
    ' Unity ratios are shown as numbers to three decimal places, matching the unit that AddRatio
    ' stores.
    tabledata.Cols.AddDouble("Unity", "Ratio", Unit.Unity.Places3, Ratio)
    tabledata.Cols.AddResults(ResultPass, "Result", "")
    Create_Table = tabledata.With()
  End Function

End Class

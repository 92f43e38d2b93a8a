' Decides whether a calculation method applies to the structure currently loaded in
' MainMenuGlobal.ASCE, and produces colour-tagged report lines explaining each check. Each
' criterion has a configuration member (a list of accepted names, a required flag or a
' ClsValueCriteriaCollection), a private getter that reads the live model, a Valid property that
' compares the two and a Result property that formats the comparison. Nothing from the model is
' cached: every getter re-reads the global chain, so answers follow whatever structure is current
' at the moment of the call. The default Valid(zone) property combines every Valid flag, and
' Results gathers every Result line in a fixed order.
Imports ZalsaDex


<Serializable>
Public Class ClsMethodCriteria
    Public Property Description As String
    Public Property Reference As String
    ''' <summary>
    ''' Nothing whenever ASCE or its Standard is missing; the getters below test for that or absorb
    ''' it with null propagation.
    ''' </summary>
    Public ReadOnly Property ActiveBuilding As ClsBuilding
        Get
            Return MainMenuGlobal.ASCE?.Standard?.ActiveBuilding
        End Get
    End Property

    ''' <summary>
    ''' An empty list places no restriction on the structure type, because CheckListforString passes
    ''' when the list has no items.
    ''' </summary>
    Public Property ValidStructureTypes As IEnumerable(Of String)
    Private ReadOnly Property StructureType As String
        Get
            Return MainMenuGlobal.ASCE?.Standard?.Structures.CurrentItem.Name
        End Get
    End Property

    Public ReadOnly Property ValidStructureType As Boolean
        Get
            Return CheckListforString(ValidStructureTypes, StructureType)
        End Get
    End Property

    Public ReadOnly Property ResultStructureType As String
        Get
            Return ListResult("Structure Type", StructureType, ValidStructureTypes, ValidStructureType)
        End Get
    End Property


    Public Property ValidRoofTypes As IEnumerable(Of String)
    Private ReadOnly Property RoofType As String
        Get
            Return ActiveBuilding?.CurrentRoofType?.RoofTypeName
        End Get
    End Property

    Public ReadOnly Property ValidRoofType As Boolean
        Get
            Return CheckListforString(ValidRoofTypes, RoofType)
        End Get
    End Property

    Public ReadOnly Property ResultRoofType As String
        Get
            Return ListResult("Roof Type", RoofType, ValidRoofTypes, ValidRoofType)
        End Get
    End Property


    Public Property ValidBinRoofTypes As IEnumerable(Of String)
    Private ReadOnly Property BinRoofType As String
        Get
            ' Non-bin structures report "Flat", so a ValidBinRoofTypes list that includes "Flat"
            ' also accepts every structure that is not a bin.
            If Not IsBin() Then Return "Flat"
            Return Bin.Roof_Type
        End Get
    End Property

    Public ReadOnly Property ValidBinRoofType As Boolean
        Get
            Return CheckListforString(ValidBinRoofTypes, BinRoofType)
        End Get
    End Property

    Public ReadOnly Property ResultBinRoofType As String
        Get
            Return ListResult("Bin Roof Type", BinRoofType, ValidBinRoofTypes, ValidBinRoofType)
        End Get
    End Property



    ''' <summary>
    ''' Each collection pairs a set of roof types with its own slope rules; an empty list switches
    ''' the roof-type-and-slope check off.
    ''' </summary>
    Public Property RoofCriteria As List(Of ClsRoofCriteriaCollection) = New List(Of ClsRoofCriteriaCollection)
    Public ReadOnly Property ValidRoofCriteria As Boolean
        Get
            ' The check passes only when some collection lists the active building's roof type and
            ' that collection's own slope check also passes; a roof type that no collection lists
            ' fails.
            If RoofCriteria.Count = 0 Then Return True
            Dim Matching = MatchingRoofCriteria()
            Return Matching IsNot Nothing AndAlso Matching.ValidSlope
        End Get
    End Property

    Private Function MatchingRoofCriteria() As ClsRoofCriteriaCollection
        ' Only the first collection that lists the type is used, so when several collections share
        ' a roof type, the order of RoofCriteria decides which slope rules apply. This reads
        ' ActiveBuilding.RoofType, not the RoofTypeName that the RoofType property above uses.
        Return RoofCriteria.FirstOrDefault(Function(item) item.RoofTypes.Contains(ActiveBuilding?.RoofType))
    End Function


    Public ReadOnly Property ResultRoofCriteria() As List(Of String)
        Get
            Dim ResultRoofTypes As New List(Of String)
            Dim ResultRoofSlope As String = ""
            Dim result As New List(Of String)
            If RoofCriteria.Count > 0 Then
                For Each item In RoofCriteria
                    ResultRoofTypes.AddRange(item.RoofTypes)
                Next
                ' The slope line comes from the first collection that lists the roof type, as in
                ' ValidRoofCriteria. It stays "" when no collection lists it.
                ResultRoofSlope = If(MatchingRoofCriteria()?.Result, "")
                Dim validresult As Boolean
                ' Passes when any collection lists the roof type, without the slope test; the
                ' slope outcome appears only in the second line added below.
                If ResultRoofTypes.Contains(ActiveBuilding?.RoofType) Then validresult = True Else validresult = False
                ' The colour suffix comes from the first collection's ResultColor, which needs at
                ' least one collection; the surrounding Count check guarantees one.
                result.Add("Roof Type = " & ActiveBuilding?.RoofType & ": Acceptable types are " & List_to_String(ResultRoofTypes)(0) & RoofCriteria(0).ResultColor(validresult))
                result.Add(ResultRoofSlope)
            End If
            Return result
        End Get
    End Property

    Public Property ValidBuildingTypes As IEnumerable(Of String)
    Private ReadOnly Property BuildingType As String
        Get
            ' For the "L Shaped" building type of the standard's Building, that type is reported.
            ' Any other type, or a missing Building, falls back to the active building's own type.
            If Not If(MainMenuGlobal.ASCE?.Standard?.Building?.BuildingType, "").In({"L Shaped"}) Then
                Return ActiveBuilding?.BuildingType
            Else
                Return MainMenuGlobal.ASCE.Standard.Building.BuildingType
            End If
        End Get
    End Property
    Public ReadOnly Property ValidBuildingType As Boolean
        Get
            Return CheckListforString(ValidBuildingTypes, BuildingType)
        End Get
    End Property
    Public ReadOnly Property ResultBuildingType As String
        Get
            Return ListResult("Building Type", BuildingType, ValidBuildingTypes, ValidBuildingType)
        End Get
    End Property


    Public Property MustBeSimpleDiaphragm As Boolean = False
    Private ReadOnly Property Simple_Diaphragm_Bldg() As Boolean
        Get
            ' False unless both the model and an active building exist and the SimpleDiaphragm
            ' setting is on.
            Return MainMenuGlobal.ASCE IsNot Nothing AndAlso ActiveBuilding IsNot Nothing AndAlso MainMenuGlobal.ASCE.Settings.SimpleDiaphragm.Value
        End Get
    End Property
    Public ReadOnly Property ValidSimpleDiaphragm As Boolean
        Get
            If MustBeSimpleDiaphragm Then
                Return Simple_Diaphragm_Bldg
            Else
                Return True
            End If
        End Get
    End Property

    Public ReadOnly Property ResultSimpleDiaphragm As String
        Get
            Return BooleanResult(MustBeSimpleDiaphragm, "Simple Diaphragm", Simple_Diaphragm_Bldg, ValidSimpleDiaphragm)
        End Get
    End Property

    Public Property RigidStructureOnly As Boolean
    Private ReadOnly Property RigidStructure As Boolean
        Get
            ' The model is Rigid only when the DynType setting is exactly the string "Rigid".
            Return MainMenuGlobal.ASCE IsNot Nothing And ActiveBuilding IsNot Nothing AndAlso MainMenuGlobal.ASCE.Settings.DynType = "Rigid"
        End Get
    End Property
    Public ReadOnly Property ValidRigidStructure As Boolean
        Get
            ' Without a model or building this fails even when rigidity is not required.
            ' BooleanResult still prints nothing in that case, because RigidStructureOnly is
            ' false.
            If MainMenuGlobal.ASCE Is Nothing Or ActiveBuilding Is Nothing Then Return False
            If RigidStructureOnly Then Return RigidStructure Else Return True
        End Get
    End Property
    Public ReadOnly Property ResultRigidStructure As String
        Get
            Return BooleanResult(RigidStructureOnly, "Rigid Structure", RigidStructure, ValidRigidStructure)
        End Get
    End Property


    Public Property ChannelingAllowed As Boolean = True
    Private ReadOnly Property IsChanneling() As Boolean
        Get
            ' CBool converts the stored IsChanneling setting. A missing model or building counts
            ' as no channeling.
            Return ((MainMenuGlobal.ASCE IsNot Nothing AndAlso ActiveBuilding IsNot Nothing) AndAlso CBool(MainMenuGlobal.ASCE.Settings.IsChanneling))
        End Get
    End Property
    Public ReadOnly Property ValidNoChanneling As Boolean
        Get
            If ChannelingAllowed Then
                Return True
            Else
                Return Not IsChanneling
            End If
        End Get
    End Property
    Public ReadOnly Property ResultChanneling As String
        Get
            ' The requirement flag is inverted, so a line appears only when channeling is
            ' forbidden. For example, with channeling present the line reads "Channeling = True:
            ' acceptable value is False|Red".
            Return BooleanResult(Not ChannelingAllowed, "Channeling", IsChanneling, ValidNoChanneling)
        End Get
    End Property


    Public Property MustNotBeCustomRoof As Boolean = False
    Private ReadOnly Property IsCustomRoof As Boolean
        Get
            ' Reads ASCE.Building rather than Standard.Building. If any link in the chain is
            ' Nothing, the roof counts as custom, so a method that forbids custom roofs fails
            ' until a roof type exists.
            Return If(MainMenuGlobal.ASCE?.Building?.CurrentRoofType?.IsCustomRoof(), True)
        End Get
    End Property
    Public ReadOnly Property ValidIsCustomRoof As Boolean
        Get
            Return Not MustNotBeCustomRoof OrElse Not IsCustomRoof
            ' If Custom roof and method does not allow Custom roof, then return false                
        End Get
    End Property
    Public ReadOnly Property ResultIsCustomRoof As String
        Get
            Return BooleanResult(MustNotBeCustomRoof, "Custom Roof", IsCustomRoof, ValidIsCustomRoof)
        End Get
    End Property

    Public Property HtCriteria As ClsValueCriteriaCollection = New ClsValueCriteriaCollection
    Private ReadOnly Property Ht() As Double
        Get
            Return MainMenuGlobal.ASCE?.Standard?.Structure?.Ht
        End Get
    End Property
    Public ReadOnly Property ValidHt As Boolean
        Get
            ' The collection's default member receives the height and returns whether it meets the
            ' rules. An empty collection passes without evaluating it.
            Return Not HtCriteria.HasItems OrElse HtCriteria(Ht)
        End Get
    End Property
    Public ReadOnly Property ResultHt As List(Of String)
        Get
            Return HtCriteria.Results("Ht", Ht, PublicUnits.Unit.Length.Ft_m_3places)
        End Get
    End Property


    Public Property HeightToWidthCriteria As ClsValueCriteriaCollection = New ClsValueCriteriaCollection
    Public ReadOnly Property ValidHeightToWidth As Boolean
        Get
            ' With no Building on the standard, the ratio check passes outright rather than
            ' failing.
            If MainMenuGlobal.ASCE?.Standard?.Building Is Nothing Then Return True
            Return Not HeightToWidthCriteria.HasItems OrElse HeightToWidthCriteria(RatioHW) ' If Criteria is blank or met, then return true
        End Get
    End Property
    Private ReadOnly Property RatioHW() As Double
        Get
            If ActiveBuilding IsNot Nothing Then
                Dim ht = ActiveBuilding?.Ht()
                Dim width = ActiveBuilding?.Least_Hor_Dim
                ' The ratio is height over least horizontal dimension. For example, a height of 30
                ' and a least dimension of 60 give 0.5, which is then tested against
                ' HeightToWidthCriteria.
                Return ht / width
            End If
            Return 0
        End Get
    End Property
    Public ReadOnly Property ResultHeightToWidth As List(Of String)
        Get
            Return HeightToWidthCriteria.Results("Ht / Least Horizontal Dimension", RatioHW, PublicUnits.Unit.None.Places2)
        End Get
    End Property


    Public Property LengthToWidthCriteria As ClsValueCriteriaCollection = New ClsValueCriteriaCollection
    Public ReadOnly Property ValidLengthToWidth As Boolean
        Get
            If MainMenuGlobal.ASCE?.Standard?.Building Is Nothing Then Return True
            ' The same rules must hold for both orientations. For example, a 60 by 30 plan gives
            ' L/W = 2 and W/L = 0.5, and the check passes only if the collection accepts both 2
            ' and 0.5.
            Return Not LengthToWidthCriteria.HasItems OrElse ' If Criteria is blank or met, then return true
                Not {LengthToWidthCriteria(Length / Width), LengthToWidthCriteria(Width / Length)}.Contains(False)
        End Get
    End Property
    Private ReadOnly Property Length As Double
        Get
            Return ActiveBuilding?.Length_Of_Ridge()
        End Get
    End Property
    ''' <summary>
    ''' Typed Object, so Length / Width and Width / Length are resolved by late binding at run time.
    ''' </summary>
    Private ReadOnly Property Width() As Object
        Get
            Return ActiveBuilding?.WidthNorm_To_Ridge()
        End Get
    End Property
    Public ReadOnly Property ResultLengthToWidth As List(Of String)
        Get
            ' Produces one block of lines for L/W followed by one for W/L, matching the two values
            ' tested in ValidLengthToWidth.
            Dim result = LengthToWidthCriteria.Results("L / W ", Length / Width, PublicUnits.Unit.None.Places2)
            result.AddRange(LengthToWidthCriteria.Results("W / L ", Width / Length, PublicUnits.Unit.None.Places2))
            Return result
        End Get
    End Property


    Public Property FrequencyCriteria As ClsValueCriteriaCollection = New ClsValueCriteriaCollection
    Public ReadOnly Property ValidFrequency As Boolean
        Get
            ' Unlike most checks, this one fails whenever the model or active building is missing,
            ' even when no frequency criteria are set.
            If MainMenuGlobal.ASCE Is Nothing OrElse ActiveBuilding Is Nothing Then Return False
            If FrequencyCriteria IsNot Nothing AndAlso FrequencyCriteria.Count <> 0 Then
                ' With criteria present, the check still passes when NF is zero or the dynamic
                ' type is not "Rigid". The frequency rules are applied only to a rigid structure
                ' with a non-zero frequency.
                Return MainMenuGlobal.ASCE.Settings.NF.IsZero Or MainMenuGlobal.ASCE.Settings.DynType <> "Rigid" OrElse FrequencyCriteria(MainMenuGlobal.ASCE.Settings.NF)
            End If
            Return True
        End Get
    End Property

    Private ReadOnly Property NF As Double
        Get
            ' Returns 0 without a model, so ResultFrequency can still format a value.
            If MainMenuGlobal.ASCE Is Nothing Then Return 0
            Return MainMenuGlobal.ASCE.Settings.NF
        End Get
    End Property
    Public ReadOnly Property ResultFrequency As List(Of String)
        Get
            Return FrequencyCriteria.Results("Natural Frequency ", NF, PublicUnits.Unit.Dynamic.Hz)
        End Get
    End Property


    Public Property SlopeCriteria As ClsValueCriteriaCollection = New ClsValueCriteriaCollection
    Public ReadOnly Property ValidSlope As Boolean
        Get
            Return Not SlopeCriteria.HasItems OrElse SlopeCriteria(Slope)
        End Get
    End Property
    Private ReadOnly Property Slope As Double
        Get
            ' Bins use the bin roof slope and other structures use the active building's current
            ' roof slope, both in degrees. Without a model, the slope is 0.
            If IsBin() Then Return If(MainMenuGlobal.ASCE Is Nothing, 0, Bin.SlopeRoof.Degrees.Value)
            Return If(MainMenuGlobal.ASCE Is Nothing OrElse ActiveBuilding Is Nothing, 0, ActiveBuilding?.CurrentRoofType.SlopeCC.Degrees.Value)
        End Get
    End Property
    Public ReadOnly Property ResultSlope As List(Of String)
        Get
            Return SlopeCriteria.Results("Slope ", Slope, PublicUnits.Unit.Angular.Degrees.Places2)
        End Get
    End Property


    Public Property ValidZoneTypes As IEnumerable(Of String)

    Public Property ZoneType As String = ""
    Public ReadOnly Property ValidZoneType As Boolean
        Get
            Return CheckListforString(ValidZoneTypes, ZoneType)
        End Get
    End Property
    Public ReadOnly Property ResultZoneType As String
        Get
            Return ListResult("Zone Type", ZoneType, ValidZoneTypes, ValidZoneType)
        End Get
    End Property


    Public Property ParapetCriteria As ClsValueCriteriaCollection = New ClsValueCriteriaCollection
    Public ReadOnly Property ValidParapet As Boolean
        Get
            ' Unlike the other value checks, this one also accepts a ParapetCriteria of Nothing;
            ' Results tests for that before reading ResultParapet.
            Return ParapetCriteria Is Nothing OrElse ParapetCriteria.Count = 0 OrElse ParapetCriteria(Parapet)
        End Get
    End Property
    Private ReadOnly Property Parapet As Double
        Get
            Dim parapetclass = MainMenuGlobal.ASCE?.Standard?.Building?.Parapet
            ' The height is taken from the active building only when the standard's Building says
            ' a parapet exists. Otherwise 0 is tested, so a minimum-height rule fails for
            ' buildings without a parapet.
            Return If(parapetclass IsNot Nothing AndAlso parapetclass.IsParapet, ActiveBuilding?.Parapet.Parapet_Ht, 0)
        End Get
    End Property
    Public ReadOnly Property ResultParapet As List(Of String)
        Get
            Return ParapetCriteria.Results("Parapet ", Parapet, PublicUnits.Unit.Length.In_mm)
        End Get
    End Property

    Public Property MustNotBeElevated As Boolean = False
    Public ReadOnly Property ValidElevated As Boolean
        Get
            ' Passes unless elevation is forbidden and the standard's Building is marked elevated.
            ' A missing Building counts as not elevated.
            Return Not MustNotBeElevated OrElse Not Elevated
        End Get
    End Property
    Private ReadOnly Property Elevated As Boolean
        Get
            Return MainMenuGlobal.ASCE?.Standard?.Building IsNot Nothing AndAlso MainMenuGlobal.ASCE.Standard.Building.IsElevated
        End Get
    End Property
    Public ReadOnly Property ResultElevated As String
        Get
            Return BooleanResult(MustNotBeElevated, "Building Elevated", Elevated, ValidElevated)
        End Get
    End Property


#Region "Bin Criteria"
    Private Function IsBin() As Boolean
        Return MainMenuGlobal.ASCE?.IsBin
    End Function

    Private Function Bin() As ClsBin
        ' Without a model, this returns a new empty ClsBin rather than Nothing. Diameter and
        ' Slenderness then read that object instead of returning their 0 fallback.
        If MainMenuGlobal.ASCE Is Nothing Then Return New ClsBin
        ' Nothing for non-bin structures. Otherwise the current structure is cast to ClsBin, which
        ' relies on IsBin being true only when the structure is a ClsBin.
        Return If(IsBin(), CType(MainMenuGlobal.ASCE.Structure, ClsBin), Nothing)
    End Function

    Public Property DiameterCriteria As ClsValueCriteriaCollection = New ClsValueCriteriaCollection
    Private ReadOnly Property Diameter() As Double
        Get
            ' Each call of Bin() evaluates the model again, so the Nothing test and the read below
            ' use separate calls.
            If Bin() Is Nothing Then Return 0
            Return Bin.D_Dia.Feet.Value
        End Get
    End Property
    Public ReadOnly Property ValidDiameter As Boolean
        Get
            Return Not DiameterCriteria.HasItems OrElse DiameterCriteria(Diameter)
        End Get
    End Property
    Public ReadOnly Property ResultDiameter As List(Of String)
        Get
            Return DiameterCriteria.Results("Diameter", Diameter, PublicUnits.Unit.Length.Ft_m_3places)
        End Get
    End Property

    Public Property SlendernessCriteria As ClsValueCriteriaCollection = New ClsValueCriteriaCollection
    Private ReadOnly Property Slenderness() As Double
        Get
            If Bin() Is Nothing Then Return 0
            Return Bin.Slenderness
        End Get
    End Property
    Public ReadOnly Property ValidSlenderness As Boolean
        Get
            Return Not SlendernessCriteria.HasItems OrElse SlendernessCriteria(Slenderness)
        End Get
    End Property
    Public ReadOnly Property ResultSlenderness As List(Of String)
        Get
            Return SlendernessCriteria.Results("Slenderness", Slenderness, PublicUnits.Unit.None.Places3)
        End Get
    End Property


    Public Property BinMustBeGroup As Boolean = False
    Private ReadOnly Property IsBinGroup() As Boolean
        Get
            ' Grouped means a bin that is not isolated. Grouped and isolated are therefore
            ' opposites for a bin, and setting both BinMustBeGroup and BinMustBeIsolated rejects
            ' every bin.
            Return IsBin() AndAlso Not Bin.IsIsolated()
        End Get
    End Property
    Public ReadOnly Property ValidIsBinGroup As Boolean
        Get
            If MainMenuGlobal.ASCE Is Nothing Then Return False
            ' The grouping rule is enforced only for bins. Non-bin structures pass, but a missing
            ' model fails.
            If IsBin() AndAlso BinMustBeGroup Then Return IsBinGroup Else Return True
        End Get
    End Property
    Public ReadOnly Property ResultIsBinGroup As String
        Get
            Return BooleanResult(BinMustBeGroup, "Bin Grouped", IsBinGroup, ValidIsBinGroup)
        End Get
    End Property
    Public Property BinMustBeIsolated As Boolean = False
    Private ReadOnly Property IsBinIsolated() As Boolean
        Get
            Return IsBin() AndAlso Bin.IsIsolated()
        End Get
    End Property
    Public ReadOnly Property ValidIsBinIsolated As Boolean
        Get
            If MainMenuGlobal.ASCE Is Nothing Then Return False
            ' Mirrors ValidIsBinGroup: only bins are tested, and only when BinMustBeIsolated is
            ' set.
            If IsBin() AndAlso BinMustBeIsolated Then Return IsBinIsolated Else Return True
        End Get
    End Property
    Public ReadOnly Property ResultIsBinIsolated As String
        Get
            Return BooleanResult(BinMustBeIsolated, "Bin Isolated", IsBinIsolated, ValidIsBinIsolated)
        End Get
    End Property

#End Region

    Default ReadOnly Property Valid(zone As String) As Boolean
        Get
            ' This getter also stores the zone. ValidZoneType and ResultZoneType then read it, so
            ' Results reports whichever zone was passed to the last Valid call.
            ZoneType = zone
            ' Every flag is evaluated, with no short-circuit, so each getter in the list runs on
            ' every call even after an earlier one has failed.
            Dim Criteria = {ValidStructureType,
                           ValidBuildingType,
                           ValidRoofType,
                           ValidRoofCriteria,
                           ValidSimpleDiaphragm,
                           ValidRigidStructure,
                           ValidNoChanneling,
                           ValidHt,
                           ValidHeightToWidth,
                           ValidLengthToWidth,
                           ValidFrequency,
                           ValidSlope,
                           ValidZoneType,
                           ValidParapet,
                           ValidElevated,
                           ValidIsCustomRoof,
                           ValidIsBinGroup,
                           ValidIsBinIsolated,
                           ValidDiameter,
                           ValidSlenderness,
                           ValidBinRoofType}

            If zone = "1_OHz" Then
                ConsoleOut(ValidStructureType, NameOf(ValidStructureType))
                ConsoleOut(ValidBuildingType, NameOf(ValidBuildingType))
                ConsoleOut(ValidRoofType, NameOf(ValidRoofType))
                ConsoleOut(ValidRoofCriteria, NameOf(ValidRoofCriteria))
                ConsoleOut(ValidSimpleDiaphragm, NameOf(ValidSimpleDiaphragm))
                ConsoleOut(ValidRigidStructure, NameOf(ValidRigidStructure))
                ConsoleOut(ValidNoChanneling, NameOf(ValidNoChanneling))
                ConsoleOut(ValidHt, NameOf(ValidHt))
                ConsoleOut(ValidHeightToWidth, NameOf(ValidHeightToWidth))
                ConsoleOut(ValidLengthToWidth, NameOf(ValidLengthToWidth))
                ConsoleOut(ValidFrequency, NameOf(ValidFrequency))
                ConsoleOut(ValidSlope, NameOf(ValidSlope))
                ConsoleOut(ValidZoneType, NameOf(ValidZoneType))
                ConsoleOut(ValidParapet, NameOf(ValidParapet))
                ConsoleOut(ValidElevated, NameOf(ValidElevated))
                ConsoleOut(ValidIsCustomRoof, NameOf(ValidIsCustomRoof))
                ConsoleOut(ValidIsBinGroup, NameOf(ValidIsBinGroup))
                ConsoleOut(ValidIsBinIsolated, NameOf(ValidIsBinIsolated))
                ConsoleOut(ValidDiameter, NameOf(ValidDiameter))
                ConsoleOut(ValidSlenderness, NameOf(ValidSlenderness))
                ConsoleOut(ValidBinRoofType, NameOf(ValidBinRoofType))
            End If

            ' The array holds Booleans, so the string "False" is converted to the Boolean False.
            ' The method is valid only when every entry in the array is True.
            Return Not Criteria.Contains("False")
        End Get
    End Property

    Private Sub ConsoleOut(Validate As Boolean, ValidateString As String)
    End Sub

    Public ReadOnly Property Results() As List(Of String)
        Get
            ' The order here fixes the order of lines in the report. Single-line results use Add
            ' and multi-line value results use AddRange.
            Dim result As New List(Of String) From {ResultStructureType, ResultBuildingType, ResultRoofType}

            result.AddRange(ResultRoofCriteria)
            result.Add(ResultSimpleDiaphragm)
            result.Add(ResultRigidStructure)
            result.Add(ResultChanneling)
            result.AddRange(ResultHt)
            result.AddRange(ResultHeightToWidth)
            result.AddRange(ResultLengthToWidth)
            result.AddRange(ResultFrequency)
            result.AddRange(ResultSlope)
            result.Add(ResultZoneType)
            ' ParapetCriteria is the only collection tested for Nothing here; the other value
            ' collections are assumed to be set, as their initialisers provide.
            If ParapetCriteria IsNot Nothing Then result.AddRange(ResultParapet)
            result.Add(ResultElevated)
            result.Add(ResultIsCustomRoof)
            result.AddRange(ResultDiameter)
            result.AddRange(ResultSlenderness)
            result.Add(ResultIsBinGroup)
            result.Add(ResultIsBinIsolated)
            result.Add(ResultBinRoofType)

            ' Criteria that are not configured produce "" from ListResult or Nothing from
            ' BooleanResult. Removing blanks leaves only the lines for criteria that are actually
            ' in force.
            result.RemoveAll(Function(x) IsBlank(x))
            Return result
        End Get
    End Property

    Protected Function CheckListforString(ListStr As IEnumerable(Of String), Str As String) As Boolean
        ' An empty accepted list means any value passes. Otherwise the current string must match
        ' one of the accepted entries through InAny.
        Return Not ListStr.HasItems OrElse Str.InAny(ListStr)
    End Function

    Private Function ResultColor(result As Boolean) As String
        ' The "|Red" or "|Green" suffix is appended to each report line to carry its pass or fail
        ' state.
        If Not result Then Return "|Red" Else Return "|Green"
    End Function
    Protected Function ListResult(parameter As String, currentvalue As String, acceptablevalues As IEnumerable(Of String), currentResult As Boolean) As String
        ' Returns "" when no values are configured, so Results drops the line.
        If Not acceptablevalues.HasItems Then Return ""
        ' The verb follows the count of accepted values. For example, one accepted value gives
        ' "Roof Type = Gable: acceptable value is " followed by the list text and the colour
        ' suffix.
        Dim Word = If(acceptablevalues.Count = 1, "value is ", "values are ")
        Return parameter & " = " & currentvalue & ": acceptable " & Word & List_to_String(acceptablevalues.ToList, 10000, True)(0) & ResultColor(currentResult)
    End Function

    Private Function BooleanResult(required As Boolean, parameter As String, currentvalue As Boolean, currentresult As Boolean) As String
        ' Returns Nothing for an optional criterion, so that criterion adds no line.
        If Not required Then Return Nothing
        ' The acceptable value is the current value when the check passed and its opposite when it
        ' failed. For example, MustNotBeElevated with an elevated building gives "Building
        ' Elevated = True: acceptable value is False|Red".
        Return parameter & " = " & currentvalue.ToString & ": acceptable value is " & If(currentresult = True, currentvalue, Not currentvalue).ToString & ResultColor(currentresult)
    End Function

End Class

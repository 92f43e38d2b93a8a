' Provides the riser-related base for notifying model objects: it resolves which ClsRiser an
' object belongs to, reads riser height and dimensions at an elevation, and checks elevation
' inputs against the riser's bottom and top. Riser is the hub: RiserHt, the Find* lookups and both
' validators go through it, so a missing riser switches each of them to local values or
' zero-valued defaults. Setting RiserHt writes into the shared riser when one resolves and then
' revalidates. Display members (ButtonText, Entities, visibility and layer) are neutral defaults
' for derived classes to override.
Imports devDept.Eyeshot

<Serializable>
Public MustInherit Class WPFNotificationsBaseRiser
    Inherits WPFNotificationsBase
    Implements IEyeshotEntity

    ''' <summary>
    ''' Explicitly assigned riser; it has the highest priority in the Riser getter.
    ''' </summary>
    Private _Riser As ClsRiser
    ''' <summary>
    ''' Height used only while no riser resolves.
    ''' </summary>
    Private _RiserHt As Double

    <Parents.NoParent>
    <Validation.NoGlobalValidate>
    <Extensions.NoClone>
    Property Riser As ClsRiser
        Get
            ' Candidates are passed in priority order: explicit assignment, nearest ClsRiser
            ' ancestor, then the stack system's riser.
            Return FirstValid(Of ClsRiser)({_Riser, FindParent(Of ClsRiser)(Me), StackSys?.Riser})
        End Get
        Set(value As ClsRiser)
            _Riser = value
        End Set
    End Property
#Region "Properties - Ht, StackHt, Codes"

    <Parents.NoParent>
    <Extensions.NoClone>
    Public Property RiserHt As Double
        Get
            ' With a riser, the height lives on the riser, so every object under that riser sees
            ' the same value.
            Return If(Riser IsNot Nothing, Riser.Ht, _RiserHt)
        End Get
        Set(value As Double)
            ' Under the "Demo" license level, any assigned height is replaced by Demo_Stack_Ht.
            If SecurityLibrary.LicenseLevel = "Demo" Then value = SecurityLibrary.Demo_Stack_Ht()
            If Riser IsNot Nothing Then
                Riser.Ht = value
            Else
                _RiserHt = value
            End If

            ' Revalidates after every assignment because the elevation limits depend on this
            ' height.
            Validate()
        End Set
    End Property
    Public Function IsRiser() As Boolean
        ' A zero height means there is no riser extent.
        Return IsNotZero(RiserHt)
    End Function

    Protected Function Liner() As ClsLiner
        Return FindParent(Of ClsLiner)(Me)
    End Function

    Protected Function IsLiner() As Boolean
        ' True only when a riser resolves and its RiserType matches the single listed entry.
        Return Riser IsNot Nothing AndAlso Extensions.[In](Riser.RiserType, {"Liner "})
    End Function
    Protected Function LinerInputs() As ClsLinerInputs
        Return Liner()?.LinerInputs
    End Function

    ''' <summary>
    ''' Selects a liner entry by position.
    ''' </summary>
    Property LinerIndex As Integer = 0 'defaulted to 0

    Public Function StackHt() As Double
        ' Yields 0 when there is no stack system.
        Return If(StackSys?.StackHt(), 0)
    End Function
    Public Function Codes() As ClsCodes
        Return StackSys?.Codes
    End Function

    Protected Function IsMainStack() As Boolean
        ' True when no riser resolves, or when its RiserType matches the single listed entry.
        Return Riser Is Nothing OrElse Extensions.[In](Riser.RiserType, {"Stack "})
    End Function
#End Region
#Region "Virtual Stress Functions to Write In"

    Public Overridable Function FindOD(Elev As Double, Optional DefaultValueFeet As Double = 0) As Units.Length
        ' With no riser or no dimensions, the OD is 0 inches instead of Nothing.
        FindOD = If(Riser?.Dims?.FindOD(Elev, DefaultValueFeet), Units.Length.From.Inches(0))
        ' Rounds to 0.000001 so that values compare consistently.
        FindOD.Value = Round_Precision(FindOD.Value, 0.000001)
    End Function

    Public Overridable Function FindID(Elev As Double, Optional DefaultValueInches As Double = 0) As Units.Length
        ' Unlike FindOD, the fallback is a new, unrounded Length object, not a zero length.
        Return If(Riser?.Dims?.FindID(Elev, DefaultValueInches), New Units.Length(Me, "ID", "ID", Nothing, PublicConst.Sign.Signed, "FindID"))
    End Function

    Public Overridable Function FindThk(Elev As Double, IsCorroded As Boolean, Optional DefaultValueInches As Double = 0) As Units.Length
        Return If(Riser?.Dims?.FindThk(Elev, IsCorroded, DefaultValueInches), Units.Length.From.Inches(0))
    End Function

    Public Overridable Function FindCor(Elev As Double, Optional DefaultValueInches As Double = 0) As Units.Length
        Return If(Riser?.Dims?.FindCor(Elev, DefaultValueInches), Units.Length.From.Inches(0))
    End Function

    Public Overridable Function FindMaterial(Elev As Double) As ClsRisMatl
        ' Returns an empty material, not Nothing, when there is no riser, material list or match.
        Return If(Riser?.RisMatls?.FindAtElevation(Elev), New ClsRisMatl)
    End Function
#End Region

    Protected Overrides Sub ValidateElevation(elevpropname As String, elevvalue As Double, header As String)
        ' With a zero height, the top limit becomes the value itself, so the upper bound cannot
        ' fail. For example, RiserHt 0 and elevation 30 give top 30.
        Dim topvalue As Double = If(IsZero(RiserHt, 0.0001), elevvalue, RiserHt)
        ' With no height or no riser, the bottom limit is 0.
        Dim bottomvalue As Double = If(IsZero(RiserHt, 0.0001) Or Riser Is Nothing, 0, Riser.BottomElevation)
        ' Fix if within .01 of end elevation (perhaps due to feet and inches conversion electrical noise)
        UpdateIfClose(elevvalue, topvalue, 0.01)
        ' Values within 0.01 of either end are taken as that end, e.g. 99.995 with a top of 100
        ' passes.
        UpdateIfClose(elevvalue, bottomvalue, 0.01)
        ClearErrors(elevpropname)
        Select Case elevvalue
            Case < bottomvalue
                AddError(elevpropname, "The Elevation can not be below the bottom of the stack (" & Unit.Elevation.Flex3.SendStrToForm(bottomvalue, True, True) & ")", header)
            ' Valid range. A value between a negative bottom and 0, or NaN, matches no earlier
            ' case and reaches Case Else.
            Case 0 To topvalue

            Case > topvalue
                AddError(elevpropname, "The Elevation can not be above the top of the stack (" & Unit.Elevation.Flex3.SendStrToForm(RiserHt, True, True) & ")", header)
            Case Else
                AddError(elevpropname, $"Invalid Input in Top Elevation field", header)
        End Select
    End Sub

    Protected Overrides Sub ValidationElevationRange(topName As String, topValue As Double, bottomName As String, bottomValue As Double, header As String) 'Call in the Top Elevation property
        ' With a nonzero riser height, the limit is the global stack height, not RiserHt.
        Dim StackTop As Double = If(IsZero(RiserHt, 0.0001), topValue, ElevationHelper.StackHtGlobal)  'Define StackTop height
        Dim StackBottom As Double = If(Riser Is Nothing, 0, Riser.BottomElevation)
        ' Fix if within .01 of end elevation (perhaps due to feet and inches conversion electrical noise)
        UpdateIfClose(topValue, StackTop, 0.01)
        UpdateIfClose(bottomValue, StackTop, 0.01)
        UpdateIfClose(topValue, StackBottom, 0.01)
        UpdateIfClose(bottomValue, StackBottom, 0.01)
        ' If top and bottom end up within 0.01, they become equal, which then triggers both
        ' "equal" errors below.
        UpdateIfClose(topValue, bottomValue, 0.01)

        ClearErrors(topName)

        'Define input errors for top elevation
        Dim elev As String = $"({Unit.Elevation.Flex3.SendStrToForm(topValue, True, True)})"

        ' Only the first matching case reports. For example, top 50 with bottom 60 reports "less
        ' than or equal" for the top.
        Select Case topValue
            Case < StackBottom
                AddError(topName, $"The Top Elevation {elev} can not be below the bottom of the stack (" & Unit.Elevation.Flex3.SendStrToForm(StackBottom, True, True) & ")", header)
            Case <= bottomValue
                AddError(topName, $"The Top Elevation {elev} can not be less than or equal to the bottom Elevation (" & Unit.Elevation.Flex3.SendStrToForm(bottomValue, True, True) & ")", header)
            Case > StackTop
                AddError(topName, $"The Top Elevation {elev} can not be above the top of the stack (" & Unit.Elevation.Flex3.SendStrToForm(StackTop, True, True) & ")", header)
        End Select

        ClearErrors(bottomName)
        ' Reports against the top value as adjusted above. For example, bottom 60 with top 50
        ' gives the "greater than or equal" error.
        Select Case bottomValue
            Case < StackBottom
                AddError(bottomName, "The Bottom Elevation can not be below the bottom of the stack (" & Unit.Elevation.Flex3.SendStrToForm(StackBottom, True, True) & ")", header)
            Case >= topValue
                AddError(bottomName, "The Bottom Elevation can not be greater than or equal to the top Elevation (" & Unit.Elevation.Flex3.SendStrToForm(topValue, True, True) & ")", header)
            Case > StackTop
                AddError(bottomName, "The Bottom Elevation can not be above the top of the stack (" & Unit.Elevation.Flex3.SendStrToForm(StackTop, True, True) & ")", header)
        End Select
    End Sub

    Property EntitiesChanged As Boolean = False Implements IEyeshotEntity.EntitiesChanged
    Public Overridable ReadOnly Property ButtonText As String
        Get
            Return "Button Text"
        End Get
    End Property
    Property Visible As Boolean = True Implements IEyeshotEntity.Visible
    Property Layer As String = Nothing Implements IEyeshotEntity.Layer
    Property LayerElevations As String = Nothing Implements IEyeshotEntity.LayerElevations
    ''' <summary>
    ''' The base class supplies no geometry; derived classes override this to draw.
    ''' </summary>
    Public Overridable Function Entities(Optional Adjust As ClsEntitiesAdjust = Nothing) As EntityList Implements IEyeshotEntity.Entities
        Return Nothing
    End Function


#Region " Other Static or Conditional Properties "
    Protected Function IsDetailedOutputFunc() As Boolean
        ' Reads the detailed-output flag of the current stress code via the stack system.
        Return StackSys?.Codes?.CurrentStress?.IsDetailedOutput
    End Function
#End Region

End Class

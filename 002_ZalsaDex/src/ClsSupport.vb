' Models one support point of a riser at a given elevation. The SupportType string drives the six
' restraint flags Fx through Mz, and feature flags decide whether the gap, displacement and spring
' options are available at all. Setting Elevation or SupportType runs Validate, which checks the
' support against the parent Riser and publishes its errors and warnings. Constructors assign
' SupportType before the explicit restraint values, so the explicit values overwrite the type's
' defaults. Entities turns the current state into Eyeshot meshes, either spring graphics delegated
' to the owned Springs object or revolved guide rings placed around the riser.
Imports System.Windows
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry

<Serializable>
Public Class ClsSupport
    Inherits WPFNotificationsBaseRiser
    Implements IUserInput
    Implements Eyeshot_Methods.IEntities
    Implements IElevation

#Region "Elevation"
    Private _elevation As Double
    ''' <summary>
    ''' Every assignment revalidates, so an elevation outside the riser's range shows an error at
    ''' once.
    ''' </summary>
    Public Property Elevation() As Double Implements IElevation.Elevation
        Get
            Return _elevation
        End Get
        Set(Value As Double)
            _elevation = Value
            Validate()
        End Set
    End Property
    Public Property ElevationUI As UIEntry = New UIEntry(Me, NameOf(Elevation), PublicConst.UITypes.DoubleU, Unit.Elevation.Flex3, "Elevation", "The elevation where the support is located.  Normally, if the stack is supported at the base of the stack then this would be zero. ", NameOf(ElevationUI))
#End Region

#Region "Support Type"
    ''' <summary>
    ''' Rebuilt on every read. A Liner only offers Fixed and Guide. Any other riser, including when
    ''' Riser is Nothing and the comparison is False, gets Fixed, Pinned and Guide, plus the options
    ''' AddByFlag includes only when their feature flag is on. "Custom" is never offered, although
    ''' the setter still handles it.
    ''' </summary>
    Public ReadOnly Property SupportTypeList As IEnumerable(Of String)
        Get
            Dim _List As New List(Of String)
            With _List
                If Riser?.RiserType = "Liner " Then
                    .Add("Fixed")
                    .Add("Guide")
                Else
                    .Add("Fixed")
                    .Add("Pinned")
                    .Add("Guide")
                    .AddByFlag("Guide w/ Gap", Flags.Stack.GuideWGap)
                    .AddByFlag("Guide w/ Displacement", Flags.Stack.GuideWDisplacement)
                    .AddByFlag("Guide w/ Spring", Flags.Stack.Springs)
                    .AddByFlag("Fixed w/ Spring(s)", Flags.Stack.Springs)
                End If
            End With
            Return _List
        End Get
    End Property

    Private _supportType As String
    ''' <summary>
    ''' The setter runs in a fixed order: it downgrades disabled options, resets the restraints,
    ''' stores the type, mirrors it into Springs and then validates. For example, with
    ''' Flags.Stack.Springs off, "Guide w/ Spring" becomes "Fixed" and all six restraints end up
    ''' True.
    ''' </summary>
    Public Property SupportType As String
        Get
            Return _supportType
        End Get
        Set(value As String)

            ' A value whose feature flag is off falls back to "Fixed", so a saved file with a
            ' disabled type still loads as a stable support.
            If Not Flags.Stack.GuideWGap AndAlso value.In("Guide w/ Gap") Then
                value = "Fixed"
            End If

            If Not Flags.Stack.GuideWDisplacement AndAlso value.In("Guide w/ Displacement") Then
                value = "Fixed"
            End If

            If Not Flags.Stack.Springs AndAlso value.In("Guide w/ Spring", "Fixed w/ Spring(s)") Then
                value = "Fixed"
            End If

            ' Guides restrain only the lateral Fx and Fz. Pinned adds Fy and My. "Custom" leaves
            ' the current flags untouched so the user can edit them. Any other value, including
            ' "Fixed" and "Fixed w/ Spring(s)", restrains all six.
            Select Case value
                Case "Guide", "Guide w/ Displacement", "Guide w/ Gap", "Guide w/ Spring"
                    Fx.Value = True
                    Fy.Value = False
                    Fz.Value = True
                    Mx.Value = False
                    My.Value = False
                    Mz.Value = False
                Case "Pinned"
                    Fx.Value = True
                    Fy.Value = True
                    Fz.Value = True
                    Mx.Value = False
                    My.Value = True
                    Mz.Value = False
                Case "Custom"


                Case Else
                    Fx.Value = True
                    Fy.Value = True
                    Fz.Value = True
                    Mx.Value = True
                    My.Value = True
                    Mz.Value = True
            End Select

            _supportType = value

            ' Springs is a settable property, so the mirror is skipped if it has been replaced
            ' with Nothing.
            If Springs IsNot Nothing Then
                Springs.SupportType = Me._supportType
            End If

            Validate()


        End Set
    End Property
    ''' <summary>
    ''' The drop-down items come from SupportTypeList, bound by name, so the choices follow the
    ''' riser type and flags.
    ''' </summary>
    Public Property SupportTypeUI As UIDropDown = New UIDropDown(Me, NameOf(SupportType), "Support Type", "Select the type of support.  Fixed means that all forces and moments are restrained.  Pinned indicates that the Fx and Fz are restrained, but Mx and Mz are free to be released.  My is always restrained, otherwise the structure would be unstable.", NameOf(SupportTypeUI)) With {.BindItemSource = NameOf(SupportTypeList)}

#Region "SpringSupports"
    ''' <summary>
    ''' Fx is editable only for "Custom". Under "Custom", setting it also sets Fz, which is never
    ''' enabled, so the two lateral restraints stay paired.
    ''' </summary>
    Public Property Fx As Units.Boolean = New Units.Boolean(Me, Subscript("F", "x"), "", "The support provides restraint in the +/- X direction.", NameOf(Fx)) With {
        .SetEnable = Function(x As ClsSupport) x.SupportType = "Custom",
        .BaseOverrideSet = Sub(x, value) If x.SupportType = "Custom" Then x.Fz = value
    }
    Public Property Fy As Units.Boolean = New Units.Boolean(Me, Subscript("F", "y"), "", "The support provides restraint in the +/- Y direction.", NameOf(Fy)) With {
       .SetEnable = Function(x As ClsSupport) x.SupportType = "Custom"
       }
    Public Property Fz As Units.Boolean = New Units.Boolean(Me, Subscript("F", "z"), "", "The support provides restraint in the +/- Z direction.", NameOf(Fz)) With {
       .SetEnable = Function(x As ClsSupport) False,
       .BaseOverrideSet = Sub(x, value) If x.SupportType = "Custom" Then value = x.Fx
       }
    ''' <summary>
    ''' Same pairing as Fx and Fz: Mx is editable only for "Custom" and drives Mz, which is never
    ''' enabled.
    ''' </summary>
    Public Property Mx As Units.Boolean = New Units.Boolean(Me, Subscript("M", "x"), "", "The support provides restraint for rotation about the X axis.", NameOf(Mx)) With {
        .SetEnable = Function(x As ClsSupport) x.SupportType = "Custom",
        .BaseOverrideSet = Sub(x, value) If x.SupportType = "Custom" Then x.Mz = value
    }
    Public Property My As Units.Boolean = New Units.Boolean(Me, Subscript("M", "y"), "", "The support provides restraint for rotation about the Y axis.", NameOf(My)) With {
        .SetEnable = Function(x As ClsSupport) x.SupportType = "Custom"
        }
    Public Property Mz As Units.Boolean = New Units.Boolean(Me, Subscript("M", "z"), "", "The support provides restraint for rotation about the Z axis.", NameOf(Mz)) With {
        .SetEnable = Function(x As ClsSupport) False,
        .BaseOverrideSet = Sub(x, value) If x.SupportType = "Custom" Then value = x.Mx
        }
    ''' <summary>
    ''' Signed value, editable only when the displacement feature is on and the type is "Guide w/
    ''' Displacement".
    ''' </summary>
    Public Property DisplacementX As Units.Length = New Units.Length(Me, "Displacement", "Displacement", $"Enter the displacement that should be imposed on the support.{vbCrLf}{vbCrLf}{ValretroStackUltimateNote}", PublicConst.Sign.Signed, NameOf(DisplacementX)) With {
        .SetEnable = Function(x As ClsSupport) Flags.Stack.GuideWDisplacement AndAlso x.SupportType = "Guide w/ Displacement"
        }
    ''' <summary>
    ''' Unsigned, and editable only when the gap feature is on and the type is "Guide w/ Gap".
    ''' </summary>
    Public Property Gap As Units.Length = New Units.Length(Me, NameOf(Gap), "Gap", $"Specify the gap that is between the stack and support. In other words the stack will have no lateral resistance until the displacement at that elevation meets or exceeds this gap dimension and then full lateral restraint will be provided. When this type of support is selected you are not able to also model guy wires and you are not able to perform a non-linear P-Delta analysis.{vbCrLf}{vbCrLf}{ValretroStackUltimateNote}", PublicConst.Sign.UnSigned, NameOf(Gap)) With {
        .SetEnable = Function(x As ClsSupport) Flags.Stack.GuideWGap AndAlso x.SupportType = "Guide w/ Gap"
    }
    ''' <summary>
    ''' Owned child editor. Parent points back here so the spring object can reach this support.
    ''' </summary>
    Public Property Springs As ClsSupportSpring = New ClsSupportSpring With {.Parent = Me}
    Public ReadOnly Property ButtonSpringsText As String
        Get
            ' Button caption is "N/A" for every type that has no springs.
            Return If(SupportType.In("Guide w/ Spring", "Fixed w/ Spring(s)"), Springs.ButtonText, "N/A")
        End Get
    End Property
    Public ReadOnly Property SpringsToolTip As String
        Get
            ' Three cases: a non-spring type explains which types accept springs; a spring type
            ' with the feature on gives usage text; a spring type with the feature off gets only
            ' the shared note.
            If SupportType.NotIn("Guide w/ Spring", "Fixed w/ Spring(s)") Then
                Return $"Springs Are only valid for {"Guide w/ Spring"} and {"Fixed w/ Spring(s)"}.{vbCrLf}{vbCrLf}{ValretroStackUltimateNote}"
            ElseIf Flags.Stack.Springs AndAlso SupportType.In("Guide w/ Spring", "Fixed w/ Spring(s)") Then
                Return $"Click to specify the spring parameters which are used to simulate flexibility in the supports for the structure. This could be used to represent the case where the stack is supported by another structure which can not be considered rigid.{vbCrLf}{vbCrLf}{ValretroStackUltimateNote}"
            Else
                Return $"{ValretroStackUltimateNote}"
            End If
        End Get
    End Property
    ''' <summary>
    ''' The button needs both a spring type and the springs feature flag. ExcludedInputEcho keeps it
    ''' out of the input echo.
    ''' </summary>
    Public Property SpringsUI As UIButton = New UIButton(Me, NameOf(ButtonSpringsText), "Springs", "", NameOf(SpringsUI)) With {.Description = "Springs",
        .SetEnable = Function(x As ClsSupport) (x.SupportType.In("Guide w/ Spring", "Fixed w/ Spring(s)")) AndAlso Flags.Stack.Springs,
        .SetToolTip = Function(x As ClsSupport) x.SpringsToolTip,
        .ClickMethod = AddressOf SpringsClick,
        .ExcludedInputEcho = True}
    ''' <summary>
    ''' Opens the generic editor on Springs through its IUserInput interface and assigns the result
    ''' back. Validation reruns only if the editor reports a change.
    ''' </summary>
    Protected Sub SpringsClick()
        Dim _riser As IUserInput = Springs
        Dim _changed = WPFUserInput.Edit(_riser, "Spring Supports", "Parameters", "Description", "Value", "Units", True, True, True, True, 10, True, Nothing)
        Me.Springs = _riser
        If _changed Then Validate()
    End Sub
#End Region

    Public Function IsLateralSpring() As Boolean

        ' Non-short-circuit And evaluates every operand, so Springs must be non-Nothing even when
        ' the flag is off. The result is True only when the feature is on, the spring acts
        ' laterally and Kx is nonzero.
        Return Flags.Stack.Springs And Springs.IsLateral() And Springs.Kx.IsNotZero

    End Function
    Public Function IsVerticalSpring() As Boolean

        ' Same rule as the lateral case, for the vertical direction with Ky.
        Return Flags.Stack.Springs And Springs.IsVertical() And Springs.Ky.IsNotZero

    End Function
    Public Function IsRotationalSpring() As Boolean

        ' Same rule for rotation with Krx.
        Return Flags.Stack.Springs And Springs.IsRotation() And Springs.Krx.IsNotZero

    End Function
#End Region

#Region "Input"
    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            ' The array order sets the order in the input grid. Gap, DisplacementX and SpringsUI
            ' carry their feature flags so they can be filtered out when a feature is off.
            Return {ElevationUI, SupportTypeUI, Fx, Fy, Fz, Mx, My, Mz, Gap.AddFlag(Flags.Stack.GuideWGap), DisplacementX.AddFlag(Flags.Stack.GuideWDisplacement), SpringsUI.AddFlag(Flags.Stack.Springs)}.IEntries
        End Get
    End Property
    ''' <summary>
    ''' Riser is dereferenced directly here, so it must be set before help is built. Liners get text
    ''' about attaching to the main stack; every other riser gets the stability explanation.
    ''' </summary>
    Public Overloads ReadOnly Property Help(Optional TOCLevel As Integer = Nothing, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Dim _MySection As New ClsOutput_Collection

            With _MySection

                If Riser.RiserType = "Liner " Then

                    .AddLineMulti($"This {Riser.RiserType} is supported by the main stack.  Select the type of support that is desired from the main stack to this {Riser.RiserType}", , HorizontalAlignment.Left, , , 105)
                    .AddBlank()

                    .AddLineMulti($"Fixed: The connection between this {Riser.RiserType} and the main stack can transfer forces and moents in all directions.", , HorizontalAlignment.Left, , , 105)
                    .AddBlank()
                    .AddLineMulti($"Guide: The connection between this {Riser.RiserType} and the main stack can transfer lateral forces in the X and Z directions, but not in the vertical Y direction.  No moments are transfered.", , HorizontalAlignment.Left, , , 105)
                    .AddBlank()
                    .AddLineMulti($"A {Riser.RiserType} can only have one Fixed support and all of the remaining supports must be Guides. Please consider the possibility for differential thermal expansion in the selection of the fixed point. The most common support is to have a fixed support near the base, so that it doesn't transfer much thermal expansion to the connecting piping and/or ducting.", , HorizontalAlignment.Left, , , 105)

                Else

                    .AddLineMulti("A support can be a foundation that supports the stack, or it could be a lateral guide supporting the stack from side to side movement.  When specifying supports the structural stability must be maintained.  This means that you could enter a single fixed support (i.e. Free Standing/Self Supported Stack), or you could enter a pinned base with guy wires or a lateral guide. Two guide supports would not be acceptable, because there would be no vertical support of the stack.", , HorizontalAlignment.Left, , , 105)

                    .AddBlank()
                    .AddURL("", "https://helpdesk.example/a/solutions/articles/43000506211", "Can ValretroStack be used to Model a stack on a elevated structure such as a heater/furnace")

                End If

                .AddBlank()

            End With

            ' The custom section is appended to the standard help that is generated from
            ' UserInput.
            Return HelpBuilders.HelpBuilder.Standard(Me.UserInput, "Support", "Support", "", "", _MySection.[With], TOCLevel, HeaderTextHorizontalAlignment)

        End Get
    End Property
#End Region

#Region "Results"
    ''' <summary>
    ''' Analysis joint data for this support. Nothing in this class reads or writes these after
    ''' construction.
    ''' </summary>
    Public Property Joint As Integer

    Public Property RestraintJointNumbers As New List(Of Integer)
    Public Property JointNumber As Integer

#End Region

#Region "Description"
    ''' <summary>
    ''' When not Nothing, Description returns this text verbatim. Only the description constructor
    ''' sets it.
    ''' </summary>
    Public DescriptionOverride As String = Nothing
    Public Function Description() As String
        If DescriptionOverride IsNot Nothing Then Return DescriptionOverride
        Dim _des = SupportType
        ' Gap and displacement guides are labelled plain "Guide". For example, "Guide w/ Gap" at
        ' elevation 10 reads "Guide @ Elev " followed by 10 in the elevation unit's format.
        If SupportType.In("Guide w/ Gap", "Guide w/ Displacement") Then _des = "Guide"
        Return $"{_des} @ Elev {Unit.Elevation.Flex3.SendStrToForm(Elevation, True)}"
    End Function
#End Region

#Region "Construction"
    Public Sub New()

        Defaults()

    End Sub
    ''' <summary>
    ''' SupportType must be set first because its setter overwrites all six flags. Each explicit
    ''' value is then treated as restrained when nonzero. For example, ("Pinned", 0, 1, 1, 1, 0, 1,
    ''' 0) gives Fx, Fy, Fz and My True, and Mx and Mz False.
    ''' </summary>
    Public Sub New(_Support As String, _Elev As Double, _Fx As Double, _Fy As Double, _Fz As Double, _Mx As Double, _My As Double, _Mz As Double)

        SupportType = _Support
        Elevation = _Elev

        Fx.Value = (_Fx <> 0)
        Fy.Value = (_Fy <> 0)
        Fz.Value = (_Fz <> 0)
        Mx.Value = (_Mx <> 0)
        My.Value = (_My <> 0)
        Mz.Value = (_Mz <> 0)

        DisableValidation = False

    End Sub
    ''' <summary>
    ''' Same as the elevation overload, except Elevation is left at its default of 0 and the text
    ''' becomes DescriptionOverride. Defaults is not called, so Layer is not set here.
    ''' </summary>
    Public Sub New(_Support As String, _Description As String, _Fx As Double, _Fy As Double, _Fz As Double, _Mx As Double, _My As Double, _Mz As Double)

        SupportType = _Support
        DescriptionOverride = _Description

        Fx.Value = (_Fx <> 0)
        Fy.Value = (_Fy <> 0)
        Fz.Value = (_Fz <> 0)
        Mx.Value = (_Mx <> 0)
        My.Value = (_My <> 0)
        Mz.Value = (_Mz <> 0)

        DisableValidation = False

    End Sub
    ''' <summary>
    ''' Same as the first overload, with the displacement written through the Inches view of
    ''' DisplacementX.
    ''' </summary>
    Public Sub New(_Support As String, _Elev As Double, _Fx As Double, _Fy As Double, _Fz As Double, _Mx As Double, _My As Double, _Mz As Double, _Displacement As Double)

        SupportType = _Support
        Elevation = _Elev

        Fx.Value = (_Fx <> 0)
        Fy.Value = (_Fy <> 0)
        Fz.Value = (_Fz <> 0)
        Mx.Value = (_Mx <> 0)
        My.Value = (_My <> 0)
        Mz.Value = (_Mz <> 0)
        DisplacementX.Inches.Value = _Displacement

        DisableValidation = False

    End Sub
    ''' <summary>
    ''' Order matters: setting "Fixed" sets all six restraints True. Validation is re-enabled at the
    ''' end.
    ''' </summary>
    Private Sub Defaults()
        Elevation = 0
        SupportType = "Fixed"
        Layer = "Supports"
        DisableValidation = False
    End Sub
#End Region

#Region "Validation"
    ''' <summary>
    ''' DisableValidation acts as a reentrancy guard, because the property-changed notifications
    ''' raised at the end, and setters reached from here, could call Validate again. Errors are
    ''' cleared first so each run reports only the current state.
    ''' </summary>
    Public Overloads Overrides Sub Validate()

        If DisableValidation Then Exit Sub
        DisableValidation = True
        ClearErrorsAll()

        ' With Riser Nothing the null-conditional yields Nothing, which If treats as False.
        ' Neither branch runs then, but the "Custom" check below still does.
        If Riser?.RiserType.In("Stack ") Then

            '---------------------------------------------
            'Validate Elevation
            ValidateElevation(NameOf(Elevation), Elevation, "Support")

            ' A zero gap or zero displacement behaves like a plain guide, so the user is warned,
            ' not blocked.
            If SupportType = "Guide w/ Gap" Then
                If Gap.IsZero Then
                    Gap.AddWarning("No gap has been specified, which would make this the same as using just a lateral guide.")
                End If
            End If

            If SupportType = "Guide w/ Displacement" Then
                If DisplacementX.Value.IsZero Then
                    DisplacementX.AddWarning("No Displacement has been specified, which would make this the same as using just a lateral guide.")
                End If
            End If


            ' The shared note is attached both to the specific field and to SupportType, so it
            ' shows wherever the user is looking.
            If SupportType.In("Guide w/ Gap") Then
                Gap.AddWarning(ValretroStackUltimateNote)
            End If
            If SupportType.In("Guide w/ Displacement") Then
                DisplacementX.AddWarning(ValretroStackUltimateNote)
            End If

            If SupportType.In("Fixed w/ Spring(s)", "Guide w/ Spring") Then
                AddWarning(NameOf(SupportType), ValretroStackUltimateNote, Header)
            End If

            If SupportType.In("Guide w/ Gap", "Guide w/ Displacement") Then
                AddWarning(NameOf(SupportType), ValretroStackUltimateNote, Header)
            End If

            ' Spring errors are pulled in only while the button is usable and are shown against
            ' the button's caption.
            If SpringsUI.InternalEnable Then GetErrors(Springs, "ButtonSpringsText")

        ElseIf Riser?.Include.Value AndAlso Riser?.RiserType.In("Liner ") Then

            ' The Liner range is inclusive. For example, with bottom 5 and Ht 40, an elevation of
            ' 40 passes, while 4 or 41 is an error.
            If Elevation < Riser.BottomElevation Then
                AddError(NameOf(Elevation), $"The support elevation is below the bottom of the {Riser.RiserType}.", Header)
            ElseIf Elevation > Riser.Ht Then
                AddError(NameOf(Elevation), $"The support elevation is above the top of the {Riser.RiserType}.", Header)
            End If

        End If

        ' "Custom" is reported for every riser type, even though the setter accepts it.
        If SupportType = "Custom" Then
            AddError(NameOf(SupportType), "The support type is invalid, please select a valid support type", Header)
        End If


        ValidateParent()
        IEntryHelper.RaisePropertyChangedAll(Me)
        DisableValidation = False
    End Sub
#End Region

#Region "Build Entities"
    ''' <summary>
    ''' Returns Nothing when the riser is not drawable or not included, or when the type has no
    ''' graphic (for example "Pinned" or "Guide w/ Displacement"). Any exception yields an empty
    ''' list instead.
    ''' </summary>
    Public Overloads Overrides Function Entities(Optional Adjust As ClsEntitiesAdjust = Nothing) As EntityList Implements Eyeshot_Methods.IEntities.Entities
        Try
            If Not Riser.Dims.IsRiser() Then Return Nothing ' exit early.
            If Not Riser.Include Then Return Nothing ' exit early.

            ' Spring types are drawn by Springs only while the feature is on. Otherwise "Fixed w/
            ' Spring(s)" draws nothing here.
            If Flags.Stack.Springs AndAlso SupportType.In("Fixed w/ Spring(s)", "Guide w/ Spring", "Deadman Spring(s)") Then
                Return Springs.EntitiesSprings(Elevation, Adjust)
            ElseIf SupportType.In("Guide", "Guide w/ Gap", "Fixed") Then

                ' Liner supports are drawn at a quarter of the stack size.
                Return EntitiesGuide(If(Riser.RiserType.In("Liner "), 0.25, 1), Adjust)

            End If

            Return Nothing


        Catch ex As Exception
            Return New EntityList
        End Try

    End Function

    ''' <summary>
    ''' Builds a closed zig-zag outline starting 5% outside the shell radius. For example, with OD
    ''' 4: widthX is 1, the step sizes are 0.1, the start x is 2.1, and each of the five loops rises
    ''' 0.25.
    ''' </summary>
    Private Function EntitiesFixed(Optional Adjust As ClsEntitiesAdjust = Nothing) As EntityList

        ' Does not include the small leg at the bottom.
        Dim _el As New EntityList
        Dim _Od = Riser.Dims.FindOD(Me.Elevation).Feet.Value

        Dim _NumSegPerSide = 5

        Dim _widthX = 0.25 * _Od
        Dim _widthYinner = 0.25 * _Od


        Dim _segWy = 0.5
        Dim _InnerWy = (1 - _segWy) * _widthX / _NumSegPerSide
        Dim _OutterWy = _InnerWy

        Dim _LinePoints As New ClsLineClosedLoop(False)
        _LinePoints.Add(New Point3D(_Od / 2 * 1.05, Elevation, 0))
        _LinePoints.AddRelativeToLast(_widthX * _segWy, 0, 0)

        _LinePoints.AddRelativeToLast(0, _OutterWy * 0.5, 0)
        _LinePoints.AddRelativeToLast(0, -_OutterWy, 0)

        For i = 0 To _NumSegPerSide - 1
            _LinePoints.AddRelativeToLast(_InnerWy, -_OutterWy, 0)
            _LinePoints.AddRelativeToLast(-_InnerWy, _OutterWy, 0)
            _LinePoints.AddRelativeToLast(0, _widthYinner / (_NumSegPerSide - 1), 0)

        Next

        ' The closed-loop helper is indexed with the layer name to produce the entities.
        _el.AddRange(_LinePoints("Supports"))

        Adjust?.TranslateOrigin(_el)

        Return _el

    End Function

    ''' <summary>
    ''' Repeats the early exits and the spring delegation, so it behaves the same when called
    ''' directly. The profile is drawn in the XY plane and revolved into a ring, and copies of that
    ''' ring are then rotated around the riser.
    ''' </summary>
    Private Function EntitiesGuide(Optional Scale As Double = 1, Optional Adjust As ClsEntitiesAdjust = Nothing) As EntityList

        Try

            If Not Riser.Dims.IsRiser() Then Return Nothing ' exit early. Validation needs to address invisible oebjects.
            If Not Riser.Include Then Return Nothing ' exit early.

            If Flags.Stack.Springs AndAlso SupportType.In("Fixed w/ Spring(s)", "Guide w/ Spring", "Deadman Spring(s)") Then
                Return Springs.EntitiesSprings(Elevation, Adjust)
            End If

            Dim _el As New EntityList

            'Need to assign arrays that will be used to specify points.  x,y,z
            Dim _X(20) As Double
            Dim _Y(20) As Double
            Dim _Z(20) As Double

            If Riser.Dims Is Nothing Then Return New EntityList From {DummySolid(0, 0, 0)}

            Dim _Od As Double = FindOD(Elevation, 0).Feet

            Dim _HDiam = _Od / 2

            ' Supports on short stacks shrink. For example, StackHtGlobal 25 halves the size,
            ' while 50 or more leaves Scale unchanged.
            Scale = Scale * Math.Min(StackHtGlobal / 50, 1)

            'I want to scale the deminsions so that they look proportional.  If my stack ht going in is 50 and greated then my scale will be 1.  If then going in I make the stack ht something small to fit inside a building, then the supports will not look huge.
            Dim _Lx As Single = 0.75 * Scale
            Dim _Ly As Single = 2 * Scale
            Dim _Ly1 As Single = 0.75 * Scale

            ' Scale is applied on top of the already scaled _Ly1, so the leg grows with the square
            ' of Scale. At Scale 1 it is 0.375.
            Dim _leg As Single = Scale * _Ly1 / 2

            Dim _pts As Point3D()

            ' At Scale 1 the Fixed profile runs (0,0), (2.75,0), (2.75,0.1875), (1.5,0.1875),
            ' (1.5,0.375), (0.75,0.1875), (0.75,0.375) and closes back to the origin.
            If SupportType = "Fixed" Then

                _X(1) = 0
                _Y(1) = 0
                _X(2) = _Lx + _Ly
                _Y(2) = _Y(1)

                _X(3) = _X(2)
                _Y(3) = _leg / 2

                _X(4) = _Lx * 2
                _Y(4) = _Y(3)

                _X(5) = _Lx * 2
                _Y(5) = _Ly1 / 2

                _X(6) = _Lx
                _Y(6) = _Y(3)

                _X(7) = _Lx
                _Y(7) = _Y(5)

                _pts = {
                    New Point3D(_X(1), _Y(1)),
                    New Point3D(_X(2), _Y(2)),
                    New Point3D(_X(3), _Y(3)),
                    New Point3D(_X(4), _Y(4)),
                    New Point3D(_X(5), _Y(5)),
                    New Point3D(_X(6), _Y(6)),
                    New Point3D(_X(7), _Y(7)),
                    New Point3D(_X(1), _Y(1))}

            Else

                ' At Scale 1 the guide profile runs (0,0), (2.75,0), (2.75,0.1875), (0.75,0.1875),
                ' (0.75,0.375) and closes back to the origin.
                _X(1) = 0
                _Y(1) = 0
                _X(2) = _Lx + _Ly
                _Y(2) = 0

                _X(3) = _X(2)
                _Y(3) = _leg / 2

                _X(4) = _Lx
                _Y(4) = _Y(3)

                _X(5) = _X(4)
                _Y(5) = _Ly1 / 2

                _pts = {
                        New Point3D(_X(1), _Y(1)),
                        New Point3D(_X(2), _Y(2)),
                        New Point3D(_X(3), _Y(3)),
                        New Point3D(_X(4), _Y(4)),
                        New Point3D(_X(5), _Y(5)),
                        New Point3D(_X(1), _Y(1))}

            End If

            Dim _Line = New LinearPath(_pts)
            Dim _Region = New Region(_Line)
            ' Revolves a full turn about the X axis through the origin in 20 slices, giving a ring
            ' whose axis points radially.
            Dim _Ring = _Region.RevolveAsMesh(0, 2 * Math.PI, Vector3D.AxisX, Point3D.Origin, 20, PublicConst.DwgTol)

            _Ring.EdgeStyle = Mesh.edgeStyleType.Smooth

            ' Moves the ring 10% beyond the shell radius, shifted by the reference elevation
            ' adjustment.
            _Ring.Translate(_HDiam * 1.1, Elevation + RefElevs.Elev_Adj, 0)

            Dim _RotatePI As Single

            ' The Fx restraint adds rings at 0 and π about Y, which are the +X and -X sides.
            If Fx Then
                For x = 1 To 2
                    Dim _Meshclone As Entity = _Ring.Clone

                    'The default is the create an element that looks like the attachment to the +X Axis.
                    _RotatePI = ((x - 1) * 2) * Math.PI / 2
                    _Meshclone.Rotate(_RotatePI, Vector3D.AxisY)

                    _el.Add(_Meshclone, "Supports")

                Next

            End If


            ' The Fz restraint adds rings at π/2 and 3π/2, which are the two Z sides. A guide with
            ' both flags therefore shows four rings.
            If Fz = True Then
                For x = 1 To 2
                    Dim _Meshclone As Entity = _Ring.Clone

                    'The default is the create an element that looks like the attachment to the +X Axis.

                    _RotatePI = ((x - 1) * 2) * Math.PI / 2 + Math.PI / 2
                    _Meshclone.Rotate(_RotatePI, Vector3D.AxisY)

                    _el.Add(_Meshclone, "Supports")

                Next

            End If
            ' The origin adjustment is applied after all rings are placed, so every copy moves
            ' together.
            Adjust?.TranslateOrigin(_el)

            Return _el

        Catch

            Return New EntityList

        End Try

    End Function

    ''' <summary>
    ''' Only Elevation, SupportType (and with it the restraints) and Layer are reset. Gap,
    ''' DisplacementX, Springs and DescriptionOverride keep their values.
    ''' </summary>
    Public Sub clear()
        Defaults()
    End Sub

#End Region

End Class

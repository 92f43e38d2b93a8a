''' <summary>
''' Holds the spring-support settings for a stack support: which directions (lateral X/Z, radial,
''' vertical Y, rotation about X/Z) are modeled as springs instead of rigid, and the spring constant
''' for each. Setting SupportType coerces the choice against the Flags.Stack switches and then runs
''' Validate. Each Units.Boolean checkbox is tied through BaseOverride to a plain Boolean property.
''' Visibility lambdas on the checkboxes and constants depend on SupportType and on those
''' checkboxes. Validate, FileIO, the two button-text summaries and the two Eyeshot mesh builders
''' all read the same four checkbox/constant pairs.
''' </summary>
<Serializable>
Public Class ClsSupportSpring
    Inherits WPFNotificationsBaseRiser
    Implements IUserInput

    ''' <summary>
    ''' Validation is left enabled, so the first SupportType assignment runs Validate.
    ''' </summary>
    Public Sub New()
        Header = "Support Spring"
        DisableValidation = False
    End Sub

    Private _SupportType As String
    Public Property SupportType As String
        Get
            Return Me._SupportType
        End Get
        Set(value As String)
            ' Any type that needs a feature switched off in Flags.Stack is downgraded before it is
            ' stored. Gap, displacement and spring guides and "Fixed w/ Spring(s)" fall back to
            ' "Fixed", and "Deadman Spring(s)" falls back to "Deadman". For example, with Springs
            ' off, assigning "Guide w/ Spring" stores "Fixed".
            If Flags.Stack.GuideWGap = False AndAlso value.In({"Guide w/ Gap"}) Then value = "Fixed"
            If Flags.Stack.GuideWDisplacement = False AndAlso value.In({"Guide w/ Displacement"}) Then value = "Fixed"
            If Flags.Stack.Springs = False AndAlso value.In({"Guide w/ Spring", "Fixed w/ Spring(s)"}) Then value = "Fixed"
            If Flags.Stack.Springs = False AndAlso value.In({"Deadman Spring(s)"}) Then value = "Deadman"
            Me._SupportType = value
            ' Runs after every assignment, including a coerced one, so errors are rebuilt for the
            ' type actually stored.
            Validate()
        End Set
    End Property

    Private _IsLateralValue As Boolean = False
    Public Property IsLateralValue As Boolean
        Get
            ' The getter writes True into the backing field when springs are enabled and the type
            ' is "Guide w/ Spring". Nothing here resets the field, so it stays True if SupportType
            ' later changes.
            If Flags.Stack.Springs AndAlso SupportType.In({"Guide w/ Spring"}) Then
                _IsLateralValue = True
            End If
            Return Me._IsLateralValue
        End Get
        Set
            ' Writes are dropped while the Springs flag is off, so the backing value keeps its
            ' previous state (False initially).
            If Flags.Stack.Springs Then
                Me._IsLateralValue = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Shown for both spring-bearing guide and fixed types, but editable only for "Fixed w/
    ''' Spring(s)". For "Guide w/ Spring" the box appears disabled and its linked IsLateralValue
    ''' reads True through the getter above.
    ''' </summary>
    Private _IsLateral As New Units.Boolean(Me, "IsLateral", "Use Spring to Represent Lateral Stiffness", $"Check this box if a spring is going to be added to resist deflection in the X or Z axis. If the lateral support is not completely rigid then the flexibility of that support can be approximated by utilizing the spring with an appropriate spring constant.{vbCrLf}{vbCrLf}{ValretroStackUltimateNote}", "IsLateral") With {
        .SetVisibility = Function(x As ClsSupportSpring) x.SupportType.In({"Guide w/ Spring", "Fixed w/ Spring(s)"}),
        .SetEnable = Function(x As ClsSupportSpring) x.SupportType.In({"Fixed w/ Spring(s)"}),
        .BaseOverride = "IsLateralValue"}
    Public Property IsLateral As Units.Boolean
        Get
            Return Me._IsLateral
        End Get
        Set
            Me._IsLateral = Value
        End Set
    End Property

    ''' <summary>
    ''' The only signed constant of the four; the others use UnSigned. It is visible only while
    ''' IsLateral converts to True. Its label comes from Parameter("X/Z"), giving K with subscript
    ''' "x/z".
    ''' </summary>
    Private _Kx As New Units.UniformForce(Me, Me.Parameter("X/Z", False), Description("X/Z", False), Tooltip("lateral", False), PublicConst.Sign.Signed, "Kx") With {
        .SetVisibility = Function(x As ClsSupportSpring) CBool(x.IsLateral),
        .SetDefaultKipPerInch_KNPerMillimeter = True}
    Public Property Kx As Units.UniformForce
        Get
            Return Me._Kx
        End Get
        Set
            Me._Kx = Value
        End Set
    End Property

    ''' <summary>
    ''' Like IsLateralValue, the backing value changes only when the Springs flag is on, but its
    ''' getter forces nothing.
    ''' </summary>
    Private _IsRadialValue As Boolean = False
    Public Property IsRadialValue As Boolean
        Get
            Return Me._IsRadialValue
        End Get
        Set
            If Flags.Stack.Springs Then
                Me._IsRadialValue = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Visible for both "Deadman" and "Deadman Spring(s)". "Deadman" is also the type that "Deadman
    ''' Spring(s)" collapses to when the Springs flag is off.
    ''' </summary>
    Private _IsRadial As New Units.Boolean(Me, "IsRadial", "Use Spring to Represent Radial Stiffness", $"Check this box if a spring is going to be added to resist deflection in the radial direction. The radial direction is defined as the horizontal direction in the X/Z plane that is directed from the deadman anchor point radially inward toward the centerline of the stack. If the radial support is not completely rigid then the flexibility of that support can be approximated by utlizing the spring with an apprpriate spring constant.{vbCrLf}{vbCrLf}{ValretroStackUltimateNote}", "IsRadial") With {
        .SetVisibility = Function(x As ClsSupportSpring) x.SupportType.In({"Deadman", "Deadman Spring(s)"}),
        .BaseOverride = "IsRadialValue"}
    Public Property IsRadial As Units.Boolean
        Get
            Return Me._IsRadial
        End Get
        Set
            Me._IsRadial = Value
        End Set
    End Property

    ''' <summary>
    ''' Shown only while IsRadial is checked. Its description reads "Linear Spring Constant in
    ''' RADIAL Direction", because Description upper-cases the axis text.
    ''' </summary>
    Private _Krad As New Units.UniformForce(Me, Me.Parameter("rad", False), Description("Radial", False), Tooltip("radial", False), PublicConst.Sign.UnSigned, "Krad") With {
        .SetVisibility = Function(x As ClsSupportSpring) CBool(x.IsRadial),
        .SetDefaultKipPerInch_KNPerMillimeter = True}
    Public Property Krad As Units.UniformForce
        Get
            Return Me._Krad
        End Get
        Set
            Me._Krad = Value
        End Set
    End Property

    ''' <summary>
    ''' Same write guard as the other backing values: ignored unless Flags.Stack.Springs is on.
    ''' </summary>
    Private _IsVerticalValue As Boolean = False
    Public Property IsVerticalValue As Boolean
        Get
            Return Me._IsVerticalValue
        End Get
        Set
            If Flags.Stack.Springs Then
                Me._IsVerticalValue = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Visible only for the two spring-bearing fixed and deadman types, unlike IsLateral, which is
    ''' also shown for the spring guide.
    ''' </summary>
    Private _IsVertical As New Units.Boolean(Me, "IsVertical", "Use Spring to Represent Vertical Stiffness", $"Check this box if a spring is going to be added to resist deflection in the Y axis. This would be used to represent a case where the stack is not supported on concrete and the support is not completely rigid. It wouldn't typically be useful for self supported stacks, but might be used in a special scenario for a guy wire supported stack where the tension imposed on the guy wires could cause a deflection in the vertical direction for the stack support.{vbCrLf}{vbCrLf}{ValretroStackUltimateNote}", "IsVertical") With {
        .SetVisibility = Function(x As ClsSupportSpring) x.SupportType.In({"Fixed w/ Spring(s)", "Deadman Spring(s)"}),
        .BaseOverride = "IsVerticalValue"}
    Public Property IsVertical As Units.Boolean
        Get
            Return Me._IsVertical
        End Get
        Set
            Me._IsVertical = Value
        End Set
    End Property

    Private _Ky As New Units.UniformForce(Me, Me.Parameter("Y", False), Description("Y", False), Tooltip("vertical", False), PublicConst.Sign.UnSigned, "Ky") With {
        .SetVisibility = Function(x As ClsSupportSpring) CBool(x.IsVertical),
        .SetDefaultKipPerInch_KNPerMillimeter = True}
    Public Property Ky As Units.UniformForce
        Get
            Return Me._Ky
        End Get
        Set
            Me._Ky = Value
        End Set
    End Property

    ''' <summary>
    ''' Write guard as above; the getter returns the field unchanged.
    ''' </summary>
    Private _IsRotationValue As Boolean = False
    Public Property IsRotationValue As Boolean
        Get
            Return Me._IsRotationValue
        End Get
        Set
            If Flags.Stack.Springs Then
                Me._IsRotationValue = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only "Fixed w/ Spring(s)" offers a rotational spring.
    ''' </summary>
    Private _IsRotation As New Units.Boolean(Me, "IsRotation", "Use Spring to Represent Rotational Stiffness", $"Check this box if a spring is going to be added to resist rotation about the X or Z axis. This would be used in a situation where the stack is supported upon another structure and that structure would not be considered 'Rigid'.{vbCrLf}{vbCrLf}{ValretroStackUltimateNote}", "IsRotation") With {
        .SetVisibility = Function(x As ClsSupportSpring) x.SupportType.In({"Fixed w/ Spring(s)"}),
        .BaseOverride = "IsRotationValue"}
    Public Property IsRotation As Units.Boolean
        Get
            Return Me._IsRotation
        End Get
        Set
            Me._IsRotation = Value
        End Set
    End Property

    ''' <summary>
    ''' Parameter("X/RZ", True) prefixes "r" and lower-cases the axis, giving K with subscript
    ''' "rx/rz". Default units are rotational (kip-ft/rad, kN·m/rad) rather than the per-length
    ''' units of the linear constants.
    ''' </summary>
    Private _Krx As New Units.SpringConstRotational(Me, Me.Parameter("X/RZ", True), Description("X/Z", True), Tooltip("", True), PublicConst.Sign.UnSigned, "Krx") With {
        .SetVisibility = Function(x As ClsSupportSpring) CBool(x.IsRotation),
        .SetDefaultKipFtPerRad_KNmPerRad = True}
    Public Property Krx As Units.SpringConstRotational
        Get
            Return Me._Krx
        End Get
        Set
            Me._Krx = Value
        End Set
    End Property

    ''' <summary>
    ''' Combines the four Units.Boolean entries with Or. SupportType and visibility are not
    ''' consulted, so a hidden but checked box still counts.
    ''' </summary>
    Public ReadOnly Property IsAnySpring As Boolean
        Get
            Return (IsLateral Or IsRadial Or IsVertical Or IsRotation)
        End Get
    End Property

    ''' <summary>
    ''' Example: Axis "X/Z" with IsRotational False yields subscript "x/z"; with True it would yield
    ''' "rx/z".
    ''' </summary>
    Private Function Parameter(Axis As String, Optional IsRotational As Boolean = False) As String
        Dim s1 As String = ""
        If IsRotational = True Then s1 = "r"
        Dim s2 As String = $"{s1}{Axis.ToLower}"
        Return $"{Html.Subscript("K", s2)}"
    End Function

    ''' <summary>
    ''' The linear text inserts LinearDirection into a fixed worked example. The rotational text
    ''' ignores LinearDirection, which is why Krx passes an empty string.
    ''' </summary>
    Private Function Tooltip(LinearDirection As String, Optional IsRotational As Boolean = False) As String
        If IsRotational = False Then
            Return $"The linear spring constant represents the relative stiffness in the {LinearDirection} direction. If a 1,000 lb [4450 N] force deflects the structure 1 inch [25.4 mm] then the spring constant would be 1,000 lb / 1 inch = 1,000 lb/in [4450 N / 25.4 mm = 175.2 N/mm]."
        Else
            Return "The rotational spring constant represents the relative stiffness when the structure is rotating about the horizontal X or Z axis. If a 1,000 lb-in [11,303 N-cm] moment causes the structure to rotate 1 radian, then the rotational spring constant would be 1,000 lb-in / 1 rad = 1,000 lb-in/rad  [11,303 N-cm/ 1 rad = 11,303 N-cm/rad]."
        End If
    End Function

    ''' <summary>
    ''' The axis is upper-cased, so "X/Z" stays "X/Z" and "Radial" becomes "RADIAL".
    ''' </summary>
    Private Function Description(Axis As String, Optional IsRotational As Boolean = False) As String
        If IsRotational = True Then
            Return $"Rotational Spring Constant about {Axis.ToUpper} axis"
        Else
            Return $"Linear Spring Constant in {Axis.ToUpper} Direction"
        End If
    End Function

    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            ' Each checkbox is listed immediately before the constant whose visibility depends on
            ' it.
            Return {Me.IsLateral, Me.Kx, Me.IsRadial, Me.Krad, Me.IsVertical, Me.Ky, Me.IsRotation, Me.Krx}
        End Get
    End Property

    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            ' Static prose: each paragraph is left-aligned, size 12, regular style, and separated
            ' from the next by a blank line.
            Dim Output As New ClsOutput_Collection
            With Output
                .AddLineMulti($"When analyzing steel stacks there are many real world situations that are encountered that are less than ideal. The spring support is a type of support that is offered in an attempt to more closely approximate those real world situations.  The springs allow you to represent flexibility that could occur in the supports rather than treating them as just Rigid.  The springs considered are linear springs. There are countless situations where this might apply, but here are some common scenarios where the spring support could be utilized.", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
                .AddBlank()
                .AddLineMulti($"1) Stack/Riser Laterally Supported by a Derrick structure or space frame.", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
                .AddBlank()
                .AddLineMulti($"2) Stack supported on another structure that is not completely rigid. This structure could be a space frame, building or another piece of equipment such as a Heater.", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
                .AddBlank()
                .AddLineMulti($"3) Stack supported on a foundation that is not completely rigid. This could be a concrete foundation that is not completely fixed or a foundation that is not completely pinned.", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
                .AddBlank()
                .AddLineMulti($"It can be important to consider the flexibility of supporting structures for multiple reasons. The flexibility could greatly contribute to the deflection of the structure. If there are multiple supports then the reactions at any specific support could be impacted. Finally, the dynamic behavior of the stack could be altered. The dynamics can be very important for a stack because the natural frequency can impact the wind loads (Depending upon the code being used) and it can also have a big impact on the behavior of the stack for wind induced vibration (Vortex Shedding).", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
                .AddBlank()
                .AddLineMulti($"If you have a situation where you think a spring support would make sense, the next step is to determine the effective spring constant.  If the stack is supported on a structure, such as a space frame, then you would want to consider that flexibility. If a structural model using a general purpose structural analysis package such as StaadPro, Risa3D, etc.. is available, then you can use that model to approximate the spring constant to be used.  ", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
            End With
            Return Output.[With]()
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonText As String
        Get
            ' With the Springs flag off every support reads "Rigid", whatever the checkboxes hold.
            If Flags.Stack.Springs = False Then
                Return "Rigid"
            End If
            Dim s1 As String
            ' Example: "Fixed w/ Spring(s)" with only IsVertical checked gives "Lateral = Rigid,
            ' Vertical = <Ky display>, Rotation = Rigid". Every type other than the fixed and
            ' deadman spring types, including "Guide w/ Spring", reports only the lateral part.
            If SupportType.In({"Fixed w/ Spring(s)"}) Then
                Dim sLateral As String = If(IsLateral, $"{Kx.DisplayUnit}", "Rigid")
                Dim sVertical As String = If(IsVertical, $"{Ky.DisplayUnit}", "Rigid")
                Dim sRotation As String = If(IsRotation, $"{Krx.DisplayUnit}", "Rigid")
                s1 = $"Lateral = {sLateral}, Vertical = {sVertical}, Rotation = {sRotation}"
            ElseIf SupportType.In({"Deadman Spring(s)"}) Then
                Dim sRadial As String = If(IsRadial, $"{Krad.DisplayUnit}", "Rigid")
                Dim sVertical As String = If(IsVertical, $"{Ky.DisplayUnit}", "Rigid")
                s1 = $"Radial = {sRadial}, Vertical = {sVertical}"
            Else
                Dim sLateral As String = If(IsLateral, $"{Kx.DisplayUnit}", "Rigid")
                s1 = $"Lateral = {sLateral}"
            End If
            Return s1
        End Get
    End Property

    Public ReadOnly Property ButtonTextShort As String
        Get
            If Flags.Stack.Springs = False Then
                Return "Rigid"
            End If
            Dim s1 As String
            If SupportType.In({"Fixed w/ Spring(s)"}) Then
                ' Same branches as ButtonText, reduced to "Spring" if any direction shown for that
                ' type is checked, else "Rigid".
                s1 = If(IsLateral Or IsVertical Or IsRotation, "Spring", "Rigid")
            ElseIf SupportType.In({"Deadman Spring(s)"}) Then
                s1 = If(IsRadial Or IsVertical, "Spring", "Rigid")
            Else
                s1 = If(IsLateral, "Spring", "Rigid")
            End If
            Return s1
        End Get
    End Property

    Public Overrides Sub Validate()
        If DisableValidation Then Exit Sub
        ' Skips validation when a stack system exists and the riser reports zero springs. If Riser
        ' is Nothing, the null-conditional yields Nothing, If turns it into False, and validation
        ' proceeds.
        If StackSys IsNot Nothing AndAlso If(Riser?.Supports.SpringCount.IsZero, False) Then
            Exit Sub
        End If

        ' Raising DisableValidation makes any Validate call triggered by the changes below return
        ' at its first line. It is cleared only after the property-changed notifications have gone
        ' out.
        DisableValidation = True
        ClearErrorsAll()

        If IsLateral Then
            ' Each checked direction must have a constant greater than zero, tested in
            ' pound-per-foot (or pound-foot-per-radian) units. The checkbox also gets the standing
            ' note as a warning.
            Kx.PoundPerFoot.ValueMeets(">", 0, $"Lateral Spring Constant must be greater than zero", True, False, 0.01)
            IsLateral.AddWarning(ValretroStackUltimateNote)
        End If
        If IsRadial Then
            Krad.PoundPerFoot.ValueMeets(">", 0, $"Radial Spring Constant must be greater than zero", True, False, 0.01)
            IsRadial.AddWarning(ValretroStackUltimateNote)
        End If
        If IsVertical Then
            Ky.PoundPerFoot.ValueMeets(">", 0, $"Vertical Spring Constant must be greater than zero", True, False, 0.01)
            IsVertical.AddWarning(ValretroStackUltimateNote)
        End If
        If IsRotation Then
            Krx.PoundFootPerRadian.ValueMeets(">", 0, $"Rotational Spring Constant must be greater than zero", True, False, 0.01)
            IsRotation.AddWarning(ValretroStackUltimateNote)
        End If

        ' Notifies listeners for every entry so that visibility lambdas and error states are
        ' re-read after the checks.
        IEntryHelper.RaisePropertyChangedAll(Me)
        DisableValidation = False
    End Sub

    Public Overrides Sub FileIO(Prefix As String)

        ' Each checkbox and constant is read or written under Prefix plus its name, with False or
        ' 0 as the default argument. Linear constants go through the kip-per-inch view and the
        ' rotational one through kip-foot-per-radian, independent of display units.
        IsLateral.All.LineIO(Prefix & "IsLateral", False)
        Kx.KipPerInch.LineIO(Prefix & "Kx", 0)

        IsRadial.All.LineIO(Prefix & "IsRadial", False)
        Krad.KipPerInch.LineIO(Prefix & "Krad", 0)

        IsVertical.All.LineIO(Prefix & "IsVertical", False)
        Ky.KipPerInch.LineIO(Prefix & "Ky", 0)

        IsRotation.All.LineIO(Prefix & "IsRotation", False)
        Krx.KipFootPerRadian.LineIO(Prefix & "Krx", 0)

    End Sub

    ''' <summary>
    ''' Returns an empty list when springs are disabled; otherwise it always returns four spring
    ''' meshes at the given elevation.
    ''' </summary>
    Public Function EntitiesSprings(Elevation As Double, Optional Adjust As ClsEntitiesAdjust = Nothing) As devDept.Eyeshot.EntityList
        Dim EntList As New devDept.Eyeshot.EntityList
        If Flags.Stack.Springs = False Then Return EntList

        ' The stack outside diameter at this elevation, in feet, sets every size argument of the
        ' spring mesh. The symbol therefore scales with the stack.
        Dim OD As Double = Riser.Dims.FindOD(Elevation, 0).Feet.Value 'For Scale Consistency

        ' Each spring starts 1.05·OD/2 out along Z, just outside the shell, then rotates i·90°
        ' about the Y axis through the origin. This places springs at 0°, 90°, 180° and 270°.
        ' Example: OD 10 ft gives springs 5.25 ft from the centerline.
        For i = 0 To 3
            Dim Item As devDept.Eyeshot.Entities.Mesh = devDept.Eyeshot.Entities.Mesh.CreateSpring(0.1 * OD, 0.01 * OD, 16, 24, OD * 0.1, 5.0, True, True, CType(5, devDept.Eyeshot.Entities.Mesh.natureType))
            Item.EdgeStyle = CType(0, devDept.Eyeshot.Entities.Mesh.edgeStyleType)
            Item.Translate(0.0, Elevation + RefElevs.Elev_Adj, 1.05 * OD / 2.0)
            Item.Rotate(Math.PI / 2.0 * i, devDept.Geometry.Vector3D.AxisY)
            EntList.Add(Item, "Supports")
        Next i

        Adjust?.TranslateOrigin(EntList)
        Return EntList
    End Function

    Public Function EntitiesDeadman(DeadMan As ClsDeadman, Optional Adjust As ClsEntitiesAdjust = Nothing) As devDept.Eyeshot.EntityList
        Dim EntList As New devDept.Eyeshot.EntityList
        ' Spring meshes are built only when the Springs flag is on.
        If Flags.Stack.Springs = False Then Return EntList

        ' The symbol size is 7.5% of the deadman radius; for example, radius 20 gives AdjSize 1.5.
        Dim AdjSize As Double = DeadMan.Radius * 0.075
        Dim Spring As devDept.Eyeshot.Entities.Mesh = devDept.Eyeshot.Entities.Mesh.CreateSpring(0.1 * AdjSize, 0.01 * AdjSize, 16, 24, AdjSize * 0.1, 5.0, True, True, CType(5, devDept.Eyeshot.Entities.Mesh.natureType))
        Spring.EdgeStyle = CType(0, devDept.Eyeshot.Entities.Mesh.edgeStyleType)
        ' The anchor point comes from polar coordinates in the X/Z plane. Orientation is in
        ' degrees, as the ToRadians call below confirms. Example: radius 20 at 90° gives roughly
        ' (0, elevation, 20).
        Dim v1 As New devDept.Geometry.Vector3D(DeadMan.Radius * Cos(DeadMan.Orientation, True), DeadMan.Elevation + RefElevs.Elev_Adj, DeadMan.Radius * Sin(DeadMan.Orientation, True))
        Dim p1 As New devDept.Geometry.Point3D(v1.X, v1.Y, v1.Z)
        Spring.Translate(v1)
        ' Rotations use p1 as the pivot so the spring turns in place at the anchor instead of
        ' swinging about the global origin.
        Spring.Rotate(Math.PI / 2.0, devDept.Geometry.Vector3D.AxisY, p1)

        If IsVertical Then
            ' The vertical copy is cloned before the radial rotation below, so it keeps its own
            ' orientation. It is turned -90° about Z at the anchor.
            Dim Clone = Spring.Clone
            Clone.rotate(-Math.PI / 2.0, devDept.Geometry.Vector3D.AxisZ, p1)
            EntList.Add(Clone, "Supports")
        End If
        If IsRadial Then
            ' Turning by minus the orientation about Y lines the original spring up with the
            ' radial line from the anchor toward the stack centerline.
            Spring.Rotate(-DeadMan.Orientation.ToRadians, devDept.Geometry.Vector3D.AxisY, p1)
            EntList.Add(Spring, "Supports")
        End If

        ' When an adjustment is supplied, it is applied to the whole list. Without one, the meshes
        ' stay in model coordinates.
        Adjust?.TranslateOrigin(EntList)
        Return EntList
    End Function
End Class

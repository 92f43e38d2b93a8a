' Holds the stiffener settings for a lug: the stiffener kind, its plate sizes, and the input
' entries, validation, description and file I/O built from them. The lug's Id, given to the
' constructor, decides which stiffener kinds the dropdown offers and also which fields FileIO
' reads and writes. Setting StiffType runs Validate. Validate looks up the parent LugBase and
' checks sizes against the lug's cylinder, beam or repad dimensions. A re-entrancy flag stops
' nested validation while it runs. Visibility lambdas on each entry show only the fields that the
' chosen kind uses.
Imports ZalsaDex
Imports ZalsaDex.Units
Public Module LugStiffeners

    <Serializable()> Public Class ClsLugStiffeners 'Lug Stiffeners
        Inherits Stiffener
        Implements IUserInput

        ''' <summary>
        ''' Without a lug Id, LugID stays Nothing, which matches no named Case, so StiffenerTypeList
        ''' offers the default list of none, rings and partial stiffeners.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            ' Assigning through the property runs Validate before DefaultValues has set the sizes;
            ' at that point the kind is None, so only the base checks and the property-change
            ' broadcast run.
            StiffType = LugStiffenerTypes.None
            DefaultValues()
            DisableValidation = False
        End Sub

        ''' <summary>
        ''' Leaves the kind at the field default of None without going through the setter, so
        ''' Validate does not run during construction here.
        ''' </summary>
        Sub New(_LugID As String)
            MyBase.New()
            LugID = _LugID
            DefaultValues()
            DisableValidation = False
        End Sub

        Private LugID As String
        Private _StiffenerType As String = LugStiffenerTypes.None
        ''' <summary>
        ''' These sizes match the fallback values given to FileIO for the same fields, except Ls,
        ''' which FileIO defaults to 1.
        ''' </summary>
        Private Sub DefaultValues()
            Header = "Lug Stiffeners"
            Ts.Inches.Value = 0.5
            Ds.Inches.Value = 3
            Ws.Inches.Value = 4
            Ls.Inches.Value = 0.5
            Tsl.Inches.Value = 0.5
            Tsu.Inches.Value = 0.5
            Dsl.Inches.Value = 0
            DsOverride.Value = False
        End Sub
        ''' <summary>
        ''' Every assignment revalidates, so errors and visibility follow the dropdown at once.
        ''' </summary>
        Public Overrides Property StiffType() As String
            Get
                Return _StiffenerType
            End Get
            Set(ByVal value As String)
                _StiffenerType = value
                Validate()
            End Set
        End Property
        ''' <summary>
        ''' The dropdown binds to this by name. FileIO also tests membership in this list to decide
        ''' which fields to persist, so changing a lug's list changes what is saved for it.
        ''' </summary>
        ReadOnly Property StiffenerTypeList As IEnumerable(Of String)
            Get
                ' Ids are matched exactly and case-sensitively, so an Id not listed here falls to
                ' the default list.
                Select Case LugID
                    Case "Lug_Cylinder_Vertical"
                        Return {LugStiffenerTypes.None, "Flat Bar(s)", "Structural Shape", "Custom"}
                    Case "Lug_Cylinder_Transverse", "Lug_IBeam_Transverse", "Lug_IBeam_Parallel", "Lug_Plate_Perpendicular"
                        Return {LugStiffenerTypes.None, LugStiffenerTypes.PartialStiffeners}
                    Case Else
                        Return {LugStiffenerTypes.None, LugStiffenerTypes.StiffeningRings, LugStiffenerTypes.PartialStiffeners}
                End Select
            End Get
        End Property
        Public Property StiffenerTypeUI As New UIDropDown(Me, NameOf(StiffType), "Type", "Select the type of stiffener to be used.", NameOf(StiffenerTypeUI)) With {.Description = "Type of Stiffener", .BindItemSource = NameOf(StiffenerTypeList)}
        ''' <summary>
        ''' True for any kind other than None, including the flat bar, structural shape and custom
        ''' kinds offered for vertical cylinder lugs.
        ''' </summary>
        Public ReadOnly Property IsStiff As Boolean
            Get
                Return StiffType.NotIn({LugStiffenerTypes.None})
            End Get
        End Property
        ''' <summary>
        ''' Each kind checks only the sizes it uses. Kinds with no size rule here, such as Custom,
        ''' count as valid just by being chosen.
        ''' </summary>
        Public ReadOnly Property IsStiffValid As Boolean
            Get
                Select Case StiffType
                    Case LugStiffenerTypes.PartialStiffeners
                        Return IsStiff AndAlso Ts.Inches > 0 AndAlso Ws.Inches > 0
                    Case LugStiffenerTypes.StiffeningRing
                        Return IsStiff AndAlso Ts.Inches > 0
                    Case LugStiffenerTypes.StiffeningRings
                        Return IsStiff AndAlso Tsu.Inches > 0 AndAlso Tsl.Inches > 0
                    Case Else
                        Return IsStiff
                End Select
            End Get
        End Property
        Private Const TT_Ts As String = "Enter the thickness of the Stiffener.  The stiffener is added to either strengthen the lug And/Or better distribute the local stresses into the attachment."
        ''' <summary>
        ''' BaseOverrideGet reports Nothing while no stiffener is chosen, so the base class sees no
        ''' thickness for an unstiffened lug.
        ''' </summary>
        Property Ts As Length = New Length(Me, Html.Subscript("T", "s"), "Stiffener Thickness", TT_Ts, PublicConst.Sign.Positive, "Ts") With {.SetVisibility = Function(x As ClsLugStiffeners) (x.StiffType.In({LugStiffenerTypes.StiffeningRing, LugStiffenerTypes.PartialStiffeners}) AndAlso x.IsStiff), .BaseOverrideGet = Function(x As ClsLugStiffeners) If(x.IsStiff, x.Ts.NativeValue, Nothing)}
        Private Const TT_Ws As String = "Enter the thickness of the Stiffener on each side of the lug.  The stiffener is added to either strengthen the lug and/or better distribute the local stresses into the attachment.  Please refer to the key diagram for a graphical representation of the lug with stiffeners."
        Property Ws As Length = New Length(Me, Html.Subscript("W", "s"), "Stiffener Width", TT_Ws, PublicConst.Sign.Positive, "Ws") With {.SetVisibility = Function(x As ClsLugStiffeners) (x.StiffType = LugStiffenerTypes.PartialStiffeners AndAlso x.IsStiff), .BaseOverrideGet = Function(x As ClsLugStiffeners) If(x.IsStiff, x.Ws.NativeValue, Nothing)}
        ''' <summary>
        ''' Builds the message for a width below the lug thickness, printing both values in inches
        ''' and millimetres. LugT reads as 0 when the stiffener has no parent lug.
        ''' </summary>
        ReadOnly Property ErrorWs As String
            Get
                Return $"The Stiffener width ({Ws} = {PublicUnits.Unit.Length.In_mm.SendStrToForm(Ws.Inches.Value, True, False)}) can not be less than the thickness of the lug (T = {PublicUnits.Unit.Length.In_mm.SendStrToForm(LugT, True, False)}).  Recommend increasing stiffener width ({Ws})."
            End Get
        End Property
        ''' <summary>
        ''' Must be declared above DsOverride: field initializers run in declaration order, and the
        ''' tooltip text below interpolates this value.
        ''' </summary>
        Private L1 As Object = Html.Subscript("L", "1")
        Property DsOverride As New Units.Boolean(Me, Html.Subscript("D", "over"), "Override Depth of Stiffener", $"By default the stiffener will be calculated automatically. For a single lug the depth of the stiffener will be {L1}. If it's a pair of lugs then it will be calculated to be large enough to overlap the entire {L1} region of the lug.", NameOf(DsOverride)) With {.SetVisibility = Function(x As ClsLugStiffeners) x.StiffType = LugStiffenerTypes.StiffeningRings AndAlso x.IsStiff}
        ''' <summary>
        ''' Shown for the ring-pair kind but editable only when DsOverride is ticked; otherwise the
        ''' depth is left to be worked out automatically, as the DsOverride tooltip explains.
        ''' </summary>
        Property Ds As New Length(Me, Html.Subscript("D", "s"), "Stiffener Depth", ToolTip:="Depth of Stiffener Radially from Cylindrical shell.", sign:=PublicConst.Sign.Positive, parameter:="Ds") With {.SetEnable = Function(x As ClsLugStiffeners) (x.StiffType.In({LugStiffenerTypes.StiffeningRings}) And x.DsOverride), .SetVisibility = Function(x As ClsLugStiffeners) (x.StiffType.In({LugStiffenerTypes.StiffeningRings}))}

        Property Ls As New Length(Me, Html.Subscript("L", "s"), "Distance to Stiffening Ring", ToolTip:="Distance from top of attachment to the top of the stiffening ring.", sign:=PublicConst.Sign.Positive, parameter:="Ls") With {.SetVisibility = Function(x As ClsLugStiffeners) (x.StiffType.In({LugStiffenerTypes.StiffeningRing}) AndAlso x.IsStiff)}
        Property Tsl As New Length(Me, Html.Subscript("T", "sl"), "Lower (-X) Stiffener Thickness", ToolTip:="Enter the thickness Of the Stiffener On lower (-X) side Of the lug.  The stiffener is added To either strengthen the lug And/Or better distribute the local stresses into the attachment.  Please refer To the key diagram for a graphical representation Of the lug With stiffeners.", sign:=PublicConst.Sign.Positive, parameter:="Tsl") With {.SetVisibility = Function(x As ClsLugStiffeners) (x.StiffType = LugStiffenerTypes.StiffeningRings AndAlso x.IsStiff)}
        Private Const TT_Tsu As String = "Enter the thickness Of the Stiffener On upper (+X) side Of the lug.  The stiffener is added To either strengthen the lug And/Or better distribute the local stresses into the attachment.  Please refer To the key diagram For a graphical representation Of the lug With stiffeners."
        Property Tsu As New Length(Me, Html.Subscript("T", "su"), "Upper (+X) Stiffener Thickness", ToolTip:=TT_Tsu, sign:=PublicConst.Sign.Positive, parameter:="Tsu") With {.SetVisibility = Function(x As ClsLugStiffeners) (x.StiffType = LugStiffenerTypes.StiffeningRings AndAlso x.IsStiff)}
        Private Const TT_Dsl As String = "Inside projection of lower stiffening ring.  Only the lower stiffening ring is allowed to have an ID that is inside of the shell.  The reason is that it is used to simulate a stack or vessel baseplate.  Dsl is the radial distance from the OD of the cylinder to the ID of the ring.  If a value of 0 is entered, then the ring is assumed to be welded to the OD of the cylinder."
        Property Dsl As New Length(Me, Html.Subscript("D", "sl"), "Inside Projection of Lower Stiffening Ring", ToolTip:=TT_Dsl, sign:=PublicConst.Sign.Positive, parameter:="Dsl") With {.SetVisibility = Function(x As ClsLugStiffeners) (x.StiffType = LugStiffenerTypes.StiffeningRings AndAlso x.IsStiff)}
        ''' <summary>
        ''' Order here sets the order of entries on the form and in the Help output. Entries for
        ''' other kinds stay listed and are hidden by their own visibility rules.
        ''' </summary>
        Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
            Get
                Return {StiffenerTypeUI, CountryUI, ShapeUI, SizeUI, ConfigUI, DimensionsButtonUI, CustomDescriptionUI, CustomButtonUI, CustomShapeUI,
                        FlatQty, FlatThk, FlatDepth, FlatSpacing, MaterialUI, Ts, Ws, DsOverride, Ds, Ls, Tsl, Tsu, Dsl, IsInside, ShellWidthOverride,
                        ShellWidthUI}
            End Get
        End Property
        ''' <summary>
        ''' The base checks run before the guard, so they still run when this class skips its own
        ''' checks.
        ''' </summary>
        Public Overrides Sub Validate()
            MyBase.Validate()
            If DisableValidation Then Exit Sub
            ' Set before any check so that property changes raised during validation, which could
            ' reach the StiffType setter, exit at once instead of recursing.
            DisableValidation = True
            ' Clearing first means only messages from this pass remain; a kind change therefore
            ' drops errors left over from the previous kind.
            ClearErrorsAll()
            ' Can be Nothing when the stiffener is not yet attached to a lug. Every lug-dependent
            ' rule below is then skipped rather than failing.
            Dim Lug As LugBase = Parents.GetParent(Of LugBase)(Me)
            'Validation rules for Stiffener Thickness
            If IsStiff Then
                Select Case StiffType
                    Case LugStiffenerTypes.StiffeningRings
                        'Tsl>0
                        Tsl.Inches.ValueMeets(">", 0.0)
                        Tsu.Inches.ValueMeets(">", 0.0)
                        If Lug IsNot Nothing Then
                            ' Example: a cylinder with Dcyl = 36 in allows Dsl up to 18 in.
                            Dsl.Inches.ValueMeets("<=", Lug.Dcyl.Inches.Value / 2, "Dsl can not exceed 1/2 of the Inner Diameter of the Cylinder")
                        End If
                    Case LugStiffenerTypes.StiffeningRing
                        'Stiffener Thickness >0
                        Ts.Inches.ValueMeets(">", 0.0)
                        'Stiffener Depth >0
                        Ds.Inches.ValueMeets(">", 0.0)
                        If Lug IsNot Nothing Then
                            'Stiffener location (Ls) check
                            Ls.Inches.ValueMeets("<", Lug.L1.Inches + Lug.L2.Inches - Lug.Hl.Inches, "Stiffener should not be lower than the length that is overlapped", True, True)
                            Ls.Inches.ValueMeets("<", (Lug.L1.Inches + Lug.L2.Inches - Lug.Hl.Inches) * 0.5, "Typically stiffener would not be more than halfway down the length that is overlapped", False, True)
                        End If
                    Case LugStiffenerTypes.PartialStiffeners
                        'Stiffener Thickness >0
                        Ts.Inches.ValueMeets(">", 0.0)
                        'Stiffener Width Ws > lug thickness
                        Ws.Inches.ValueMeets(">", LugT)
                        'If lug type is = lug_ibeam_parallel then Ws must be <= Bf
                        If Lug IsNot Nothing AndAlso Lug.Id = "Lug_IBeam_Parallel" AndAlso Lug.AttachBeam IsNot Nothing Then
                            ' Keeps the partial stiffeners inside the flange width Bf of the beam
                            ' the lug sits on. The rule is skipped when the lug has no attached
                            ' beam.
                            Ws.Inches.ValueMeets("<=", CDbl(Lug.AttachBeam.Bf.Inches))
                        End If

                        ' The repad rules apply only to lugs whose input entries include a
                        ' Cylinder entry.
                        If IEntryHelper.UIEntriesContains(Lug?.UIEntries, "Cylinder") Then
                            ' A missing lug counts as having no repad, so Lug is known to be
                            ' present inside this branch.
                            If If(Lug?.IsRepad, False) Then
                                Select Case Lug.Id
                                    Case "Lug_Cylinder_Longitudinal"
                                        ' Two stiffeners plus the lug and its two welds must fit
                                        ' along the repad. With Rl = 12, W1 = 1 and Twa = 0.25, Ts
                                        ' must be below (12 - 1 - 0.5) / 2 = 5.25 in.
                                        Ts.Inches.ValueMeets("<", (Lug.AttachCylinder.Rl.Inches - Lug.W1.Inches - 2 * Lug.Twa.Inches) / 2)
                                        Ws.Inches.ValueMeets("<=", CDbl(Lug.AttachCylinder.Rw.Inches), $"The Stiffener Width (Ws) ({PublicUnits.Unit.Length.In_mm.SendStrToForm(Ws.Inches.Value, True, False)}) is too large to fit on the Repad Width ({PublicUnits.Unit.Length.In_mm.SendStrToForm(Lug.Rw.Value, True, False)}). Resolve by one or more of the following:  1) Increase Repad Width (Rl), 2) Decrease stiffener width (Ws)")
                                    Case "Lug_Cylinder_Transverse"
                                        ' The transverse lug runs the other way on the repad, so
                                        ' Rw and Rl swap roles compared with the longitudinal
                                        ' case, and here Ts may equal the limit.
                                        Ts.Inches.ValueMeets("<=", (Lug.AttachCylinder.Rw.Inches - Lug.W1.Inches - 2 * Lug.Twa.Inches) / 2)
                                        Ws.Inches.ValueMeets("<=", CDbl(Lug.AttachCylinder.Rl.Inches), $"The Stiffener Width (Ws) ({PublicUnits.Unit.Length.In_mm.SendStrToForm(Ws.Inches.Value, True, False)}) is too large to fit on the Repad Length ({PublicUnits.Unit.Length.In_mm.SendStrToForm(Lug.AttachCylinder.Rl.Inches, True, False)}). Resolve by one or more of the following:  1) Increase Repad Length (Rl), 2) Decrease stiffener width (Ws)")
                                End Select
                            End If
                        End If
                End Select
            End If
            ' Refreshes every bound property so visibility, enable state and error display follow
            ' the new kind, before the guard is released.
            IEntryHelper.RaisePropertyChangedAll(Me)
            DisableValidation = False
        End Sub
        ''' <summary>
        ''' Reads the parent lug's thickness in inches and falls back to 0.0 when there is no parent
        ''' lug or no thickness value.
        ''' </summary>
        Private ReadOnly Property LugT As Double
            Get
                Dim t As CommonUnit = Parents.GetParent(Of LugBase)(Me)?.T.Inches
                Return If(t Is Nothing, 0.0, CDbl(t))
            End Get
        End Property

        Public Overrides ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection
            Get
                ' Help is built from the same UserInput list as the form, so adding an entry there
                ' also documents it.
                Return HelpBuilders.HelpBuilder.Standard(UserInput, "Lug Stiffeners", "Lug Stiffeners", "", "", Nothing, TOCLevel, HeaderTextHorizontalAlignment)
            End Get
        End Property
        ''' <summary>
        ''' Gives a one-line summary of the stiffener in flexible inch/mm units, with "None" for no
        ''' stiffener or for an unknown kind.
        ''' </summary>
        Public Overrides ReadOnly Property Description As String
            Get
                If IsStiff Then
                    Select Case StiffType
                        Case LugStiffenerTypes.StiffeningRings
                            Return $"Rings: Top = {PublicUnits.Unit.Length.In_mm_Flex.SendStrToForm(Tsu.Inches.Value, True, False)} & Bot = {PublicUnits.Unit.Length.In_mm_Flex.SendStrToForm(Tsl.Inches.Value, True, False)}"
                        Case LugStiffenerTypes.StiffeningRing
                            Return $"Ring: {PublicUnits.Unit.Length.In_mm_Flex.SendStrToForm(Ds.Inches.Value, True, False)} x {PublicUnits.Unit.Length.In_mm_Flex.SendStrToForm(Ts.Inches.Value, True, False)} Thk"
                        Case LugStiffenerTypes.PartialStiffeners
                            Return $"Partial Stiffeners: {PublicUnits.Unit.Length.In_mm_Flex.SendStrToForm(Ws.Inches.Value, True, False)} x {PublicUnits.Unit.Length.In_mm_Flex.SendStrToForm(Ts.Inches.Value, True, False)} Thk"
                        Case "Flat Bar(s)"
                            ' The flat bar and structural shape texts start with a space, unlike
                            ' the other kinds.
                            Return $" {Material} Flat Bar {FlatDepth.DisplayUnit} X {FlatThk.DisplayUnit}"
                        Case "Structural Shape"
                            Return $" {Size} {Config}"
                        Case "Custom"
                            ' Reading Description therefore also changes CustomDescription,
                            ' replacing a stored "0" with an empty string.
                            If CustomDescription = "0" Then CustomDescription = "" 'If no description entered then the default value results in 0. Change to "".
                            Return If(IsBlank(CustomDescription), $"{Material} Custom", $"{Material} {CustomDescription}")
                        Case Else
                            Return "None"
                    End Select
                Else
                    Return "None"
                End If
            End Get
        End Property

        ''' <summary>
        ''' Keys are built as prefix + "LugStiffeners." + field name, e.g. "Lug1.LugStiffeners.Ws"
        ''' for a prefix of "Lug1.". The fields handled depend on this lug's StiffenerTypeList, not
        ''' on the chosen kind, so values for unchosen kinds are still kept.
        ''' </summary>
        Public Overrides Sub FileIO(prefix As String)
            prefix &= "LugStiffeners."
            ' The kind is handled first and needs only the shared Material after it. The size
            ' blocks below depend on the lug's kind list, not on this value.
            ValretroFileIO.LineIO(prefix & "StiffenerType", StiffType, LugStiffenerTypes.None)
            ValretroFileIO.LineIO(prefix & "Material", Material, "A-36")
            ' Ds and Ts are shared by the ring and partial layouts, so either kind being offered
            ' is enough to persist them.
            If LugStiffenerTypes.StiffeningRings.In(StiffenerTypeList) OrElse LugStiffenerTypes.PartialStiffeners.In(StiffenerTypeList) Then
                Ds.Inches.LineIO(prefix & "Ds", 3)
                Ts.Inches.LineIO(prefix & "Ts", 0.5)
            End If
            If LugStiffenerTypes.StiffeningRing.In(StiffenerTypeList) Then
                Ls.Inches.LineIO(prefix & "Ls", 1)
            End If
            If LugStiffenerTypes.StiffeningRings.In(StiffenerTypeList) Then
                Tsl.Inches.LineIO(prefix & "Tsl", 0.5) 'Lower (-X) Stiffener Thickness for stiffening ring
                Tsu.Inches.LineIO(prefix & "Tsu", 0.5) 'Upper (+X) Stiffener Thickness for stiffening ring
                Dsl.Inches.LineIO(prefix & "Dsl", 0.0) 'Inside projection Of lower stiffening ring on lug type initial configuration
                ' Goes through the All view of the boolean entry, unlike the length fields, which
                ' go through their Inches view.
                DsOverride.All.LineIO(prefix & "Dover", False) 'Override depth of stiffener
            End If
            If LugStiffenerTypes.PartialStiffeners.In(StiffenerTypeList) Then
                Ws.Inches.LineIO(prefix & "Ws", 4)
            End If
            ' These groups apply to the vertical cylinder lug's list. Other lugs never offer these
            ' kinds, so their files carry none of these keys.
            If "Custom".In(StiffenerTypeList) Then
                ValretroFileIO.LineIO(prefix & "CustomDescription", CustomDescription, "")
                ValretroFileIO.LineIO(prefix & "CustomShape", CustomShape, "Flat Bar(s)")
                ' The custom stiffener collection writes its own keys under the same prefix.
                StiffenerCustomCol.FileIO(prefix)
            End If
            If "Structural Shape".In(StiffenerTypeList) Then
                ValretroFileIO.LineIO(prefix & "Country", Country, "American")
                ValretroFileIO.LineIO(prefix & "Shape", Shape, "CHANNEL")
                ValretroFileIO.LineIO(prefix & "Size", Size, "")
                ValretroFileIO.LineIO(prefix & "Config", Config, "Not Applicable")
            End If
            If "Flat Bar(s)".In(StiffenerTypeList) Then
                FlatDepth.Inches.LineIO(prefix & "Flat_Depth", 3)
                FlatThk.Inches.LineIO(prefix & "Flat_Thk", 0.5)
            End If
        End Sub
    End Class
    'Stiffener stuff
    Public Structure LugStiffenerTypes
        ''' <summary>
        ''' StiffType and StiffenerTypeList are compared with these exact strings. Changing a value
        ''' would fail to match kinds already stored in files, which would then fall to the Case
        ''' Else branches.
        ''' </summary>
        Const None = "None"
        Const StiffeningRing = "Stiffening Ring"
        Const StiffeningRings = "Stiffening Rings"
        Const PartialStiffeners = "Partial Stiffeners"
    End Structure
End Module

' Models one riser (stack shell) and turns its inputs into analysis data. Sequence and
' CreateRisElemCollection cut the shell into elevation segments using the elevations of every
' attachment. SequenceAll keeps separate segment sets for analysis, drawing and weight, and
' Setup_RisElems_SectProps attaches the composite cross-sections built by Shell_Composite_Elev1.
' Weights are gathered lazily through the default Weights property, which RisMasses, the lifting
' sections and the weight summary all read at level 0. CalcRisEffLen derives each segment's
' effective length from supports and guys, and SetupProperties runs these steps in a fixed order
' while the Entities_ functions turn the drawing segments into Eyeshot entities.
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry

''' <summary>
''' Marked serializable; the view reference _Eyeshot3D further down is excluded with NonSerialized.
''' </summary>
<Serializable()>
Public Class ClsRiser
    Inherits RiserUI
    Implements IRiser, IModelBuild

    ''' <summary>
    ''' Empty here; it satisfies IModelBuild and is overridable so a derived riser can build its own
    ''' model.
    ''' </summary>
    Public Overridable Sub ModelBuild(ByVal Eyeshot3D As UCEyeshot3D, Optional ByVal UpdateTextArrowSliders As Boolean = True) Implements IModelBuild.ModelBuild
    End Sub

    ''' <summary>
    ''' Analysis segments, replaced by SequenceAll with the Analysis or Lift sequence; effective
    ''' lengths, composites, wind areas, IsLined and section properties all read this set.
    ''' </summary>
    Public Property RisElems As ClsRisElem_Collection
    ''' <summary>
    ''' Drawing segments from the Drawing sequence, with zero entries deleted; Entities_Riser and
    ''' Entities_Elevations draw from this set.
    ''' </summary>
    Public Property RisElemsDwg As ClsRisElem_Collection
    ''' <summary>
    ''' Weight segments from the Weight sequence; when this set is empty, WeightComponentList
    ''' returns Nothing and no weights are collected at all.
    ''' </summary>
    Public Property RisElemsWt As ClsRisElem_Collection
    ''' <summary>
    ''' Point masses of the Dead load type taken from the level-0 weight table; reading Me(0) fills
    ''' the weight cache on first use. An empty collection is returned when there is no Dead entry,
    ''' and Parent is set to this riser in both cases.
    ''' </summary>
    Public ReadOnly Property RisMasses() As ClsRisMembJointLoad_Collection
        Get
            Try
                ' HasItems is checked first so an empty weight table falls to the empty-collection
                ' branch instead of looking up a key.
                If Me(0).HasItems AndAlso Me(0).ContainsKey("Dead") Then
                    Dim MembJointLoad_Col As ClsRisMembJointLoad_Collection = Me(0)("Dead")?.MemberJointLoads()
                    MembJointLoad_Col.Parent = Me
                    Return MembJointLoad_Col
                Else
                    Dim MembJointLoad_Col = New ClsRisMembJointLoad_Collection()
                    MembJointLoad_Col.Parent = Me
                    Return MembJointLoad_Col
                End If
            Catch ex As Exception
                ' Rethrows unchanged so callers see the original exception and stack.
                Throw
            End Try
        End Get
    End Property
    ''' <summary>
    ''' Same pattern as RisMasses but for the Lining load type, without the HasItems check before
    ''' ContainsKey.
    ''' </summary>
    Public ReadOnly Property LinerMasses() As ClsRisMembJointLoad_Collection
        Get
            Dim MembJointLoad_Col = If(Me(0).ContainsKey("Lining"), Me(0)("Lining")?.MemberJointLoads(), New ClsRisMembJointLoad_Collection())
            MembJointLoad_Col.Parent = Me
            Return MembJointLoad_Col

        End Get
    End Property
    ''' <summary>
    ''' Masses for dynamic analysis. Both branches start from the Dead entry's dynamic joint loads;
    ''' under the INDIAN stress code the point masses from RisMasses and LinerMasses are appended to
    ''' that same list as well.
    ''' </summary>
    Public ReadOnly Property DynamicMasses() As ClsRisMembJointLoad_Collection
        Get
            ' The stress code is read through the global stack system, not this riser's StackSys;
            ' a Nothing system yields Nothing, which matches no case and falls to Case Else.
            Select Case GlobalValretroStack.StackSys?.Codes.Code_Stress
                Case "INDIAN"
                    Dim MembJointLoad_Col = If(Me(0).ContainsKey("Dead"), Me(0)("Dead")?.MemberJointLoadsDynamic(), New ClsRisMembJointLoad_Collection())
                    MembJointLoad_Col.AddRange(RisMasses)
                    MembJointLoad_Col.AddRange(LinerMasses)
                    MembJointLoad_Col.Parent = Me
                    Return MembJointLoad_Col
                Case Else
                    Dim MembJointLoad_Col = If(Me(0).ContainsKey("Dead"), Me(0)("Dead")?.MemberJointLoadsDynamic(), New ClsRisMembJointLoad_Collection())
                    MembJointLoad_Col.Parent = Me
                    Return MembJointLoad_Col
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Dims stores the value; the setter copies it into all three segment collections so they share
    ''' one bottom, which relies on the constructor having created them.
    ''' </summary>
    Public Property BottomElevation() As Double
        Get
            Return Dims.BottomElevation
        End Get
        Set
            Dims.BottomElevation = Value
            RisElems.BottomElevation = Value
            RisElemsDwg.BottomElevation = Value
            RisElemsWt.BottomElevation = Value
        End Set
    End Property

    Private _Ht As Double
    Public Property Ht As Double
        Get
            ' Under the Demo license the stored height is ignored on read and replaced with
            ' Demo_Stack_Ht on write, so Ht always reports the demo height there.
            Return If(LicenseLevel = "Demo", Demo_Stack_Ht(), _Ht)
        End Get
        Set(Value As Double)
            _Ht = If(LicenseLevel = "Demo", Demo_Stack_Ht(), Value)
        End Set
    End Property
    Public Property Pressures() As ClsPressure_Collection

    ''' <summary>
    ''' Creates the three segment collections and the pressures with this riser as Parent before
    ''' Defaults runs, so the BottomElevation setter and later sequencing find them in place.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        RisElems = New ClsRisElem_Collection With {.Parent = Me}
        RisElemsDwg = New ClsRisElem_Collection With {.Parent = Me}
        RisElemsWt = New ClsRisElem_Collection With {.Parent = Me}
        _Ht = 0
        Pressures = New ClsPressure_Collection With {.Parent = Me}
        ' Layer name for the shell entities; Layers lists it first.
        Layer = "Stack Shell"
        ' Writes the field rather than the property, so the sub-items returned by RiserSubItems
        ' are not visited here as they would be by the property setter.
        _EntitiesChanged = False
        Defaults()
    End Sub

    ''' <summary>
    ''' Initialize all default values.  These values may be overwritten 
    ''' </summary>
    Protected Overridable Sub Defaults()
        ' The trailing space is part of the value; FileIO and Entities_Riser compare RiserType
        ' against "Stack " and "Liner " with the same space.
        Me.RiserType = "Stack "
        Me.Include.Value = True
        Settings = New RiserSettings("Stack ", True, False, True, False, True, False)
        DisableValidation = False
    End Sub

    ''' <summary>
    ''' Consider all RisSup() values and any Guy sets.  Modify Sup as required. 
    ''' </summary>
    ''' <param name="ElevationTop"></param>
    ''' <returns></returns>
    Private Function RiserSupports(ByVal ElevationTop As Double) As String
        ' Starts FREE. The first support whose elevation matches within 0.01 decides: Fx, Fz, Mx
        ' and Mz all held gives FIXED, only Fx and Fz gives PINNED, any other combination FREE. A
        ' guy set at the elevation then forces PINNED. Example: a base support with all four flags
        ' and no guys gives FIXED.
        Dim Sup As String = "FREE"

        For J As Integer = 0 To Supports.Count - 1
            With Supports(J)

                If .Elevation.IsEqual(ElevationTop, 0.01) Then
                    If .Fx = True And .Fz = True And .Mx = True And .Mz = True Then
                        Sup = "FIXED"
                    ElseIf .Fx = True And .Fz = True And .Mx = False And .Mz = False Then
                        Sup = "PINNED"
                    Else
                        Sup = "FREE"
                    End If
                    ' Only the first matching support counts; later supports at the same elevation
                    ' are ignored.
                    Exit For

                End If
            End With
        Next

        ' Guy sets override support fixity, so a FIXED support that also carries a guy set reads
        ' as PINNED.
        If IsGuyed() Then
            For J = 0 To GuySys.NumGuys - 1
                With GuySys.GuySets(J)
                    If ElevMatch(ElevationTop, .Elevation) Then
                        Sup = "PINNED"
                        Exit For
                    End If
                End With
            Next
        End If
        Return Sup

    End Function
    ''' <summary>
    ''' Walks upward from the segment's own entry toward index 0 and returns the first non-FREE
    ''' condition with that segment's top elevation. Index 0, the topmost segment, is accepted even
    ''' when FREE, so a free top returns the riser top with type FREE.
    ''' </summary>
    Private Function GetTopSupportType(ByVal RisElemIndex As Integer, ByVal List_Supports As List(Of String)) As Tuple(Of Double, String)
        Dim TopSupportElev As Double
        Dim TopSupportType As String = ""
        For Top_J As Integer = RisElemIndex To 0 Step -1
            If List_Supports(Top_J) <> "FREE" Or Top_J = 0 Then
                TopSupportElev = RisElems(Top_J).Elevation
                TopSupportType = List_Supports(Top_J)
                Exit For
            End If
        Next
        Return New Tuple(Of Double, String)(TopSupportElev, TopSupportType)
    End Function

    ''' <summary>
    ''' Walks downward from the entry below segment J. Entry RisElems.Count stands for
    ''' BottomElevation, so its elevation is the bottom of the last segment via ElBot. If every
    ''' entry below is FREE the result is elevation 0 with an empty type, which GetLeff treats as
    ''' having no bottom support.
    ''' </summary>
    Private Function GetBottomSupportType(ByVal J As Integer, ByVal List_Sup As IEnumerable(Of String)) As Tuple(Of Double, String)
        Dim BotSupportElev As Double
        Dim BotSupportType As String = ""
        ' List_Sup built by CalcRisEffLen holds RisElems.Count + 1 entries, so Bot_J up to
        ' RisElems.Count stays in range; ElementAtOrDefault returns Nothing rather than throwing
        ' past the end.
        For Bot_J As Integer = J + 1 To RisElems.Count
            If List_Sup.ElementAtOrDefault(Bot_J) <> "FREE" Then
                BotSupportElev = If(Bot_J = RisElems.Count, RisElems.ElBot(RisElems.Item(Bot_J - 1)), RisElems.Item(Bot_J).Elevation)

                BotSupportType = List_Sup.ElementAtOrDefault(Bot_J)
                Exit For
            End If
        Next
        Return New Tuple(Of Double, String)(BotSupportElev, BotSupportType)
    End Function

    Private Function GetLeff(ByVal EffectiveTopElev As Double, ByVal EffectiveBotElev As Double, ByVal RisElemBotElev As Double, ByVal TopType As String, ByVal BotType As String) As Double
        Dim Leff As Double
        ' Len is the span between the governing supports. A FREE top over a FIXED or PINNED bottom
        ' is a cantilever: EURO uses Len, codes other than INDIAN/BS4076 use 2 × Len, and unguyed
        ' INDIAN/BS4076 measure from the top support down to this segment's own bottom. Otherwise
        ' pinned-pinned uses 1.0, fixed-fixed 0.65, pinned-fixed 0.85 (INDIAN/BS4076) or 0.8, and
        ' a fixed or pinned top with no bottom support 1.0 (INDIAN/BS4076) or 2.0. Combinations
        ' not listed leave Leff at 0.
        Dim Len As Double = EffectiveTopElev - EffectiveBotElev
        If TopType = "FREE" AndAlso BotType.In({"FIXED", "PINNED"}) Then
            Select Case Codes.Code_Stress
                Case "INDIAN", "BS4076"
                    If Not IsGuyed() Then
                        Leff = EffectiveTopElev - RisElemBotElev
                    Else
                        If TopType = "" And BotType = "PINNED" Then
                            Leff = EffectiveTopElev - EffectiveBotElev
                        ElseIf TopType = "PINNED" And BotType = "PINNED" Then
                            Leff = EffectiveTopElev - EffectiveBotElev
                        ElseIf (TopType = "PINNED" And BotType = "FIXED") Or (TopType = "FIXED" And BotType = "PINNED") Then
                            Leff = (EffectiveTopElev - EffectiveBotElev) * 0.85
                        End If
                    End If
                Case "EURO"
                    Leff = Len
                Case Else
                    Leff = Len * 2
            End Select
        Else
            If TopType = "PINNED" And BotType = "PINNED" Then
                Leff = Len * 1
            ElseIf TopType = "FIXED" And BotType = "FIXED" Then
                Leff = Len * 0.65
            ElseIf (TopType = "PINNED" And BotType = "FIXED") Or (TopType = "FIXED" And BotType = "PINNED") Then
                If Codes.Code_Stress = "INDIAN" Or Codes.Code_Stress = "BS4076" Then
                    Leff = Len * 0.85
                Else
                    Leff = Len * 0.8
                End If
            ElseIf (TopType = "FIXED" Or TopType = "PINNED") And BotType = "" Then
                If Codes.Code_Stress = "INDIAN" Or Codes.Code_Stress = "BS4076" Then
                    Leff = Len * 1
                Else
                    Leff = Len * 2
                End If
            End If
        End If
        ' AISC36016 halves the result when unguyed, or when guyed and the lower support lies above
        ' the first guy set. Example: pinned top at 100, fixed bottom at 40, code AISC36016: 60 ×
        ' 0.8 = 48, halved to 24 with no guys.
        If Codes.Code_Stress = "AISC36016" Then
            If GuySys.NumGuys = 0 Then
                Leff /= 2
            Else
                With GuySys.GuySets(0)
                    If EffectiveBotElev > .Elevation Then
                        Leff /= 2
                    End If
                End With
            End If
        End If
        Return Leff
    End Function
    ''' <summary>
    ''' Sets Leff on every analysis segment. With LiftAnal False the support conditions come from
    ''' RiserSupports at each segment top and at BottomElevation; with True the lift points in
    ''' StackSys.Lift govern instead.
    ''' </summary>
    Public Sub CalcRisEffLen(ByVal LiftAnal As Boolean)

        If Not LiftAnal Then
            Dim List_Supports As New List(Of String)
            ' Loops to RisElems.Count inclusive: the extra last entry is the support condition at
            ' BottomElevation, read by GetBottomSupportType.
            For J As Integer = 0 To RisElems.Count
                List_Supports.Add(RiserSupports(If(J = RisElems.Count, BottomElevation, RisElems(J).Elevation)))
            Next

            For J As Integer = 0 To RisElems.Count - 1
                With RisElems(J)
                    ' This segment's own bottom, used only by the unguyed INDIAN/BS4076 cantilever
                    ' case in GetLeff.
                    Dim RisElemBotElev = RisElems.ElBot(RisElems(J))

                    Dim Tup_Top = GetTopSupportType(J, List_Supports)
                    Dim TopSupportElev As Double = Tup_Top.Item1
                    Dim TopSupportType As String = Tup_Top.Item2

                    Dim TupBot = GetBottomSupportType(J, List_Supports)
                    Dim BotSupportElev As Double = TupBot.Item1
                    Dim BotSupportType As String = TupBot.Item2


                    .Leff = GetLeff(TopSupportElev, BotSupportElev, RisElemBotElev, TopSupportType, BotSupportType)
                End With
            Next
        Else
            ' Lift case, judged by each segment's top elevation: above the upper lift point the
            ' segment gets twice the overhang Ht − LiftUpr, at or below the lower point twice
            ' LiftLwr, and in between the span LiftUpr − LiftLwr. Example: Ht 120, LiftUpr 90,
            ' LiftLwr 20 gives 60, 40 and 70 respectively.
            For J As Integer = 0 To RisElems.Count - 1
                With RisElems(J)
                    Dim _Elevation As Double = .Elevation
                    If _Elevation > StackSys.Lift.LiftUpr Then
                        .Leff = (Ht - StackSys.Lift.LiftUpr) * 2
                    ElseIf _Elevation <= StackSys.Lift.LiftLwr Then
                        .Leff = (StackSys.Lift.LiftLwr - 0) * 2
                    Else
                        .Leff = StackSys.Lift.LiftUpr - StackSys.Lift.LiftLwr
                    End If

                End With
            Next

        End If
    End Sub

    Public Property Layer As String

    ''' <summary>
    ''' Reads or writes the riser depending on ReadOrWrite, passing the same prefix to each part. A
    ''' part whose UI is hidden is skipped in both directions, so on read it keeps whatever values
    ''' it already held.
    ''' </summary>
    Public Overrides Sub FileIO(ByVal prefix As String)
        ValretroLogAppend("ValretroStack.ClsRiser FileIO Start")

        If ReadOrWrite = "READ" Then
            ' On read, RiserHt starts from 0 rather than from the value currently in memory before
            ' Dims.FileIO runs.
            Dims.RiserHt = 0
        End If

        Include.All.LineIO(prefix & "_INCLUDE")

        ' A Stack riser is always included, overriding whatever the include line held.
        If RiserType = "Stack " Then
            Include.Value = True
        End If
        Flare.FileIO(prefix)
        Settings.FileIO(prefix)
        Dims.FileIO(prefix)
        RisMatls.FileIO(prefix)
        StiffRings.FileIO(prefix)
        BreachCol.FileIO(prefix)

        ' FileIO_OldBreach runs only on read, after the regular BreachCol.FileIO.
        If ReadOrWrite = "READ" Then
            BreachCol.FileIO_OldBreach(prefix)
        End If


        If StiffVerColUI.InternalVisibility.ToBoolean() Then
            StiffVerticals.FileIO(prefix)
        End If
        If StrucFlangesUI.InternalVisibility.ToBoolean() Then
            StrucFlanges.FileIO(prefix)
        End If


        If LaddersUI.InternalVisibility.ToBoolean() Then
            Ladders.FileIO(prefix)
        End If
        ' Platforms are gated by the Ladders UI visibility, the same flag as Ladders.
        If LaddersUI.InternalVisibility.ToBoolean() Then
            Platforms.FileIO(prefix)
        End If

        If PipingUI.InternalVisibility.ToBoolean() Then
            Piping.FileIO(prefix)
        End If

        If RefractoryUI.InternalVisibility.ToBoolean() Then
            Refractory.FileIO(prefix)
        End If
        ' Pressures are processed with no visibility check.
        Pressures.FileIO(prefix)
        If GenAttachUniUI.InternalVisibility.ToBoolean() Then
            GenAttachUni.FileIO(prefix)
        End If
        If GenAttachConcUI.InternalVisibility.ToBoolean() Then
            GenAttachConc.FileIO(prefix)
        End If
        If JacketsUI.InternalVisibility.ToBoolean() Then
            Jackets.FileIO(prefix)
        End If
        If ExtLoadsUI.InternalVisibility.ToBoolean() Then
            ExtLoads.FileIO(prefix)
        End If

        If BaseplateUI.InternalVisibility.ToBoolean() Then
            Baseplate.FileIO(prefix)
        End If

        If SupportChairUI.InternalVisibility.ToBoolean() Then
            SupportChair.FileIO(prefix)
        End If
        If SupportsUI.InternalVisibility.ToBoolean() Then
            Supports.FileIO(prefix)
        End If

        If NozzleColUI.InternalVisibility.ToBoolean() Then
            NozzleCol.FileIO(prefix)
        End If
        ' Strakes are gated by StrakesVisible rather than a UI InternalVisibility.
        If StrakesVisible.ToBoolean() Then
            Strakes.FileIO(prefix)
        End If
        If TLDsUI.InternalVisibility.ToBoolean() Then
            TLDs.FileIO(prefix)
        End If

        If TMDsUI.InternalVisibility.ToBoolean() Then
            TMDs.FileIO(prefix)
        End If

        If DampPadUI.InternalVisibility.ToBoolean() Then
            DampPad.FileIO(prefix)
        End If

        If GuySysUI.InternalVisibility.ToBoolean() Then
            GuySys.FileIO(prefix)
        End If
        If FieldWeldsUI.InternalVisibility.ToBoolean() Then
            FieldWelds.FileIO(prefix)
        End If

        If FloorUI.InternalVisibility.ToBoolean() Then
            Floor.FileIO(prefix)
        End If
        ValretroLogAppend("ValretroStack.ClsRiser FileIO Finish")
    End Sub

    ''' <summary>
    ''' Builds the shell cross-section at one elevation into two rectangle collections, one with
    ''' corroded and one with uncorroded thickness. Breaches, nozzles, vertical stiffeners and
    ''' baseplate gussets add rectangles or openings; the cylinder itself is added only when one of
    ''' them applied or Always_Create_Composite is set. The return value tells whether any
    ''' attachment applied, not whether the cylinder was built.
    ''' </summary>
    Public Function Shell_Composite_Elev1(ByVal ElevTop As Double, ByVal ElevBot As Double, ByVal Composite_Corroded As ClsRectangle_Collection, ByVal Composite_Uncorroded As ClsRectangle_Collection, ByVal Always_Create_Composite As Boolean) As Boolean
        Try
            ' Collects the shell openings (breach and nozzle widths at their orientations); both
            ' composites pass this same list to Create_Cylinder at the end.
            Dim BreachList As List(Of Object) = List_Create(True, 360)
            Dim Created_Composite As Boolean = False
            ' OD and both thicknesses are taken at ElevTop in inches, and all geometry below is in
            ' inches.
            Dim OD As CommonUnit = Dims.FindOD(ElevTop, 0.0F).Inches
            Dim ThkCorroded As CommonUnit = Dims.FindThk(ElevTop, True, 0.0F).Inches
            Dim ThkUncorroded As CommonUnit = Dims.FindThk(ElevTop, False, 0.0F).Inches


            'Do the breach/stiffeners at the lowest elevation. 
            ' this is done to catch the torispherical breach which can be lower than breach. 

            If BreachCol IsNot Nothing AndAlso BreachCol.HasItems Then
                Using New PerformanceLogger.Scope("    Shell Composite Breach")
                    For Each Breach As ClsBreach In BreachCol
                        With Breach
                            ' DisableValidation stays True while the breach is read and is reset
                            ' at the end of the With block; nozzles, stiffeners and the baseplate
                            ' follow the same pattern.
                            .DisableValidation = True
                            Dim ElevInBreach As Boolean = .Elev_In_Breach(ElevBot)
                            ' An opening is removed only when ElevBot lies in the breach and both
                            ' width and height exceed the 0.0001 tolerance.
                            Dim BreachRemoval As Boolean = ElevInBreach And .Width.IsNotZero(0.0001) And .Height.IsNotZero(0.0001)

                            ' Troitsky bases cut the opening and, when ElevBot lies in the
                            ' vertical stiffener range, add two stiffener sets at Orientation ±
                            ' the half angle from VStiff_Half_Angle_Rads (given OD in feet).
                            If .Design_Basis = "Troitsky" Or .Design_Basis = "Troitsky Modified" Then
                                If BreachRemoval Then
                                    Created_Composite = True
                                    Breach_Removal(BreachList, .Width.Inches, .Orientation.Degrees, OD)
                                End If

                                If Breach.Elev_In_VStiff(ElevBot) Then
                                    Created_Composite = True

                                    Dim StiffCol = .VStiff.RectangleCol(True)
                                    Dim AngleHalfRad As Double = Breach.VStiff_Half_Angle_Rads(OD / 12)
                                    Dim OrienHalfPositive = .Orientation.Degrees + RadToDeg(AngleHalfRad)
                                    Dim OrienHalfNegative = .Orientation.Degrees - RadToDeg(AngleHalfRad)
                                    Me.Create_Composite_Rect_Col("Breach VStiff", StiffCol, OD, ThkCorroded, OrienHalfNegative, Composite_Corroded, Composite_Uncorroded, .VStiff)
                                    ' The clone is mirrored about the X axis so the first set's
                                    ' rectangles stay unchanged for the negative side.
                                    Dim StiffCol_Zp = StiffCol.Clone()
                                    StiffCol_Zp.Mirror_About_Xaxis()
                                    Me.Create_Composite_Rect_Col("Breach VStiff", StiffCol_Zp, OD, ThkCorroded, OrienHalfPositive, Composite_Corroded, Composite_Uncorroded, .VStiff)
                                End If

                            Else
                                ' Other bases build a section property from the breach; for a FLAT
                                ' stiffener its area is replaced by thickness × depth in inches.
                                ' When Qty is 2, a second opening and stiffener are placed at
                                ' Orien + 180.
                                If ElevInBreach Then
                                    Dim BreachStiffProp = New ClsBreachSectProp(.Elevation, .HeightShell.Feet, .Width.Feet, 1, .VStiff.A.SquareInches, .Orientation.Degrees, .Tilt.Degrees, .Projection.Inches, .Thickness.Inches)
                                    If .VStiff.Shape = "FLAT" Then BreachStiffProp.Area = .VStiff.FlatThk.Inches * .VStiff.FlatDepth.Inches
                                    If BreachRemoval Then
                                        Created_Composite = True
                                        Breach_Removal(BreachList, .Width.Inches, .Orientation.Degrees, OD)
                                    End If
                                    ' Wid comes from Width.Feet, so it is multiplied by 12 to
                                    ' match the inch geometry.
                                    If BreachStiffProp.Wid > 0 Then
                                        Created_Composite = True
                                        If BreachStiffProp.Area > 0 Then
                                            Composite_Corroded.Add_Breach_Stiff(BreachStiffProp.Wid * 12, BreachStiffProp.Area, BreachStiffProp.Orien, OD)
                                            Composite_Uncorroded.Add_Breach_Stiff(BreachStiffProp.Wid * 12, BreachStiffProp.Area, BreachStiffProp.Orien, OD)
                                        End If
                                        If BreachStiffProp.Qty = 2 Then
                                            Breach_Removal(BreachList, BreachStiffProp.Wid * 12, BreachStiffProp.Orien + 180, OD)
                                            If BreachStiffProp.Area > 0 Then
                                                Composite_Corroded.Add_Breach_Stiff(BreachStiffProp.Wid * 12, BreachStiffProp.Area, BreachStiffProp.Orien + 180, OD)
                                                Composite_Uncorroded.Add_Breach_Stiff(BreachStiffProp.Wid * 12, BreachStiffProp.Area, BreachStiffProp.Orien + 180, OD)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                            .DisableValidation = False
                        End With
                    Next
                End Using
            End If

            ' Nozzles are tested at ElevTop, not ElevBot. Each nozzle in range cuts its effective
            ' width and, when both repad thickness Rt and width Rw are positive, adds a repad
            ' between Eff_Width_Repad and Eff_Width.
            If NozzleCol IsNot Nothing And NozzleCol.HasItems Then
                Using New PerformanceLogger.Scope("    Shell Composite Nozzle")
                    For Each Nozzle As ClsNozzle In NozzleCol
                        With Nozzle
                            .DisableValidation = True
                            If .Elev_In_Noz(ElevTop) Then
                                Created_Composite = True
                                Breach_Removal(BreachList, .Eff_Width(ElevTop), .Orientation.Degrees, OD)
                                If .Rt.Inches > 0 And .Rw.Inches > 0 Then
                                    Dim Rw_Inner As Double = .Eff_Width_Repad(ElevTop)
                                    Dim Rw_Outer As Double = .Eff_Width(ElevTop)
                                    Composite_Corroded.Add_Repad(Rw_Outer, Rw_Inner, .Rt.Inches, .Orientation.Degrees, OD)
                                    Composite_Uncorroded.Add_Repad(Rw_Outer, Rw_Inner, .Rt.Inches, .Orientation.Degrees, OD)
                                End If
                            End If
                            .DisableValidation = False
                        End With
                    Next
                End Using
            End If

            ' Each vertical stiffener in range at ElevTop places its rectangle set once per entry
            ' in Orientations, using the corroded thickness for both composites.
            If StiffVerticals IsNot Nothing AndAlso StiffVerticals.HasItems Then
                Using New PerformanceLogger.Scope("    Shell Composite VStiff")
                    For Each VerStiff As ClsStiffVer In StiffVerticals
                        With VerStiff
                            .DisableValidation = True
                            If .Elev_In_VerStiff(ElevTop) Then
                                Created_Composite = True
                                Dim Rect_Col = .Rectangles
                                For j = 0 To .Orientations.Count - 1
                                    Dim Orien As Double = .Orientations(j)
                                    Me.Create_Composite_Rect_Col("VerStiff", Rect_Col, OD, ThkCorroded, Orien, Composite_Corroded, Composite_Uncorroded, VerStiff.Stiffener)
                                Next
                            End If
                            .DisableValidation = False
                        End With
                    Next
                End Using
            End If

            ' Skipped when Baseplate is Nothing, since the null-conditional gives Nothing which
            ' the If treats as False, or when its type is None.
            If Baseplate?.BaseplateType.NotIn({"None"}) Then
                Using New PerformanceLogger.Scope("    Shell Composite Baseplate")
                    With Baseplate
                        .DisableValidation = True
                        Dim ElevSupport = Supports.FindSupportEl()
                        ' Top of the gussets: support elevation plus gusset height Hg in feet.
                        Dim ElevBaseplate = ElevSupport + .Hg.Feet

                        ' And binds tighter than OrElse, so this reads: ElevTop above the support
                        ' and at or below the gusset top (0.01 tolerance), or ElevTop equal to the
                        ' support and also zero. Example: support 0, Hg 2 ft: ElevTop 1.5 passes
                        ' the first test, ElevTop 0 the second, ElevTop 2.5 fails both.
                        If (ElevTop > ElevSupport AndAlso ElevTop.IsLessThanOrEqual(ElevBaseplate, 0.01)) OrElse ElevTop.IsEqual(ElevSupport, 0.01) And ElevTop.IsZero(0.0001) Then
                            Created_Composite = True
                            ' Chair outstand is half the difference between baseplate OD and shell
                            ' OD. NumGusset 1 uses Add_VerStiff; otherwise Add_BP_2Gus with gusset
                            ' spacing Wg, each given the bolt count. Chair Segmented Plate always
                            ' uses the two-gusset form.
                            Select Case .BaseplateType
                                Case "Chair Continuous Plate"
                                    If .NumGusset = 1 Then
                                        Composite_Corroded.Add_VerStiff(((.OD.Inches.Value - OD) * 0.5), .Tg.Inches.Value, 0, CInt(.Nbolt.All.Value), OD)
                                        Composite_Uncorroded.Add_VerStiff(((.OD.Inches.Value - OD) * 0.5), .Tg.Inches.Value, 0, CInt(.Nbolt.All.Value), OD)
                                    Else
                                        Composite_Corroded.Add_BP_2Gus(((.OD.Inches.Value - OD) * 0.5), .Tg.Inches.Value, .Wg.Inches.Value, 0, CInt(.Nbolt.All.Value), OD)
                                        Composite_Uncorroded.Add_BP_2Gus(((.OD.Inches.Value - OD) * 0.5), .Tg.Inches.Value, .Wg.Inches.Value, 0, CInt(.Nbolt.All.Value), OD)
                                    End If
                                Case "Single Baseplate with Gussets"
                                    ' For a single baseplate the outstand depends on ElevTop:
                                    ' Interpolate_LinLin gets the support elevation, ElevTop, the
                                    ' top of plate plus gusset (inches divided by 12) and the full
                                    ' outstand 0.5 × (baseplate OD − shell OD).
                                    Dim Gus_Dx = Interpolate_LinLin(ElevSupport, ElevTop, ElevSupport + .Tb.Inches.Value / 12 + .Hg.Inches.Value / 12, 0.5 * (.OD.Inches.Value - OD), 1.0, True)
                                    If .NumGusset = 1 Then
                                        Composite_Corroded.Add_VerStiff(Gus_Dx, .Tg.Inches.Value, 0, CInt(.Nbolt.All.Value), OD)
                                        Composite_Uncorroded.Add_VerStiff(Gus_Dx, .Tg.Inches.Value, 0, CInt(.Nbolt.All.Value), OD)
                                    Else
                                        Composite_Corroded.Add_BP_2Gus(Gus_Dx, .Tg.Inches.Value, .Wg.Inches.Value, 0, CInt(.Nbolt.All.Value), OD)
                                        Composite_Uncorroded.Add_BP_2Gus(Gus_Dx, .Tg.Inches.Value, .Wg.Inches.Value, 0, CInt(.Nbolt.All.Value), OD)
                                    End If
                                Case "Chair Segmented Plate"
                                    Composite_Corroded.Add_BP_2Gus(((.OD.Inches.Value - OD) * 0.5), .Tg.Inches.Value, .Wg.Inches.Value, 0, CInt(.Nbolt.All.Value), OD)
                                    Composite_Uncorroded.Add_BP_2Gus(((.OD.Inches.Value - OD) * 0.5), .Tg.Inches.Value, .Wg.Inches.Value, 0, CInt(.Nbolt.All.Value), OD)
                            End Select
                        End If
                        .DisableValidation = False
                    End With
                End Using
            End If
            ' Equivalent to Always_Create_Composite Or Created_Composite. The cylinder goes in
            ' last, with the collected openings and the corroded or uncorroded thickness.
            If Always_Create_Composite Or (Created_Composite And Not Always_Create_Composite) Then
                Using New PerformanceLogger.Scope("    Shell Composite Create Cylinder")
                    Composite_Corroded.Create_Cylinder(OD, ThkCorroded, BreachList)
                    Composite_Uncorroded.Create_Cylinder(OD, ThkUncorroded, BreachList)
                End Using
            End If
            Return Created_Composite
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Places a stiffener's rectangles, given in local coordinates, onto the shell at one
    ''' orientation, adding each to both composites. Outside stiffeners start at OD/2 and extend
    ''' outward; inside ones start at OD/2 − Thk and extend inward, because Inside = −1 flips X.
    ''' ArcAdjustment shifts X before the four corners are rotated about Z through the origin, and
    ''' the centre is the mean of the rotated corners.
    ''' </summary>
    Public Sub Create_Composite_Rect_Col(ByVal Desc As String, ByVal Rect_Col As ClsRectangle_Collection, ByVal OD As Double, ByVal Thk As Double, ByVal Orien_Deg As Double, ByVal Composite_Corroded As ClsRectangle_Collection, ByVal Composite_UnCorroded As ClsRectangle_Collection, ByVal Stiffener As Stiffener)
        Dim Xc_Adder As Double = If(CBool(Stiffener.IsInside), OD / 2 - Thk, OD / 2)
        Dim Inside As Integer = If(CBool(Stiffener.IsInside), -1, 1)
        ' StackOD and StackThk are assigned before ArcAdjustment is called.
        Stiffener.StackOD = OD
        Stiffener.StackThk = Thk
        Dim ArcAdj As Double = -Stiffener.ArcAdjustment()
        For Each Rect In Rect_Col
            With Rect
                ' Rectangles with zero width or height are skipped.
                If .Dx > 0 And .Dy > 0 Then
                    Dim Pt1 = New Point3D(Xc_Adder + Inside * (.Xc - .Dx / 2) + ArcAdj, .Yc - .Dy / 2, 0)
                    Dim Pt2 = New Point3D(Xc_Adder + Inside * (.Xc + .Dx / 2) + ArcAdj, .Yc - .Dy / 2, 0)
                    Dim Pt3 = New Point3D(Xc_Adder + Inside * (.Xc + .Dx / 2) + ArcAdj, .Yc + .Dy / 2, 0)
                    Dim Pt4 = New Point3D(Xc_Adder + Inside * (.Xc - .Dx / 2) + ArcAdj, .Yc + .Dy / 2, 0)
                    Pt1 = Rotate_Pt(Pt1, Orien_Deg, Vector3D.AxisZ, New Point3D(0, 0, 0))
                    Pt2 = Rotate_Pt(Pt2, Orien_Deg, Vector3D.AxisZ, New Point3D(0, 0, 0))
                    Pt3 = Rotate_Pt(Pt3, Orien_Deg, Vector3D.AxisZ, New Point3D(0, 0, 0))
                    Pt4 = Rotate_Pt(Pt4, Orien_Deg, Vector3D.AxisZ, New Point3D(0, 0, 0))
                    ' Pt1 to Pt2 is the rectangle's local X edge, so Theta is that edge's
                    ' direction after rotation, limited by Atan to −90..90 degrees. Example before
                    ' rotation: outside stiffener, OD 120, Xc 3, Dx 6, ArcAdj 0: corners span X 60
                    ' to 66 with centre 63.
                    Dim ThetaRad = Math.Atan((Pt2.Y - Pt1.Y) / (Pt2.X - Pt1.X))
                    Dim Theta = RadToDeg(ThetaRad)

                    Composite_Corroded.AddRect(Desc, .Dx, .Dy, (Pt1.X + Pt2.X + Pt3.X + Pt4.X) / 4, (Pt1.Y + Pt2.Y + Pt3.Y + Pt4.Y) / 4, Theta, False, 0)
                    Composite_UnCorroded.AddRect(Desc, .Dx, .Dy, (Pt1.X + Pt2.X + Pt3.X + Pt4.X) / 4, (Pt1.Y + Pt2.Y + Pt3.Y + Pt4.Y) / 4, Theta, False, 0)
                End If
            End With
        Next
    End Sub

    ''' <summary>
    ''' Breach and nozzle geometry are solved first because Shell_Composite_Elev1 reads their widths
    ''' and ranges. Each segment then gets composites for its top and bottom elevations; when
    ''' nothing applies, empty collections are stored and Use_Composite is False.
    ''' </summary>
    Private Sub Setup_RisElems_SectProps()
        Using New PerformanceLogger.Scope("  Setup RisElems SectProp")
            BreachCol.Solve_Breach_Geometry()
            NozzleCol.SolveNozzleGeometry()
            For Each RisElem In RisElems
                Dim Composite_Corroded_Tmp As New ClsRectangle_Collection
                Dim Composite_Uncorroded_Tmp As New ClsRectangle_Collection

                Dim Use_Composite = Shell_Composite_Elev1(RisElem.Elevation, RisElem.ElevBot, Composite_Corroded_Tmp, Composite_Uncorroded_Tmp, False)

                RisElem.Use_Composite = Use_Composite
                RisElem.Composite_Corroded = If(Use_Composite, Composite_Corroded_Tmp, New ClsRectangle_Collection())
                RisElem.Composite_Uncorroded = If(Use_Composite, Composite_Uncorroded_Tmp, New ClsRectangle_Collection())
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Rebuilds the requested segment sets. Lift and Analysis both replace RisElems, and Lift wins
    ''' when both are set; section properties are refreshed only for that set and only when
    ''' UpdateSectionProperties is True. The drawing set drops zero entries after sequencing.
    ''' </summary>
    Public Sub SequenceAll(Optional ByVal Seq_Anal As Boolean = True, Optional ByVal Seq_Dwg As Boolean = True, Optional ByVal Seq_Wt As Boolean = True, Optional ByVal Seq_Lift As Boolean = False, Optional ByVal UpdateSectionProperties As Boolean = True) Implements IRiser.SequenceAll
        If Seq_Wt Then RisElemsWt = Sequence("Weight")
        If Seq_Lift Then
            RisElems = Sequence("Lift")
            If UpdateSectionProperties Then Setup_RisElems_SectProps()
        ElseIf Seq_Anal Then
            RisElems = Sequence("Analysis")
            If UpdateSectionProperties Then Setup_RisElems_SectProps()
        End If

        If Seq_Dwg Then
            RisElemsDwg = Sequence("Drawing")
            RisElemsDwg.Delete_Zeros()
        End If
    End Sub


    ''' <summary>
    ''' Builds a segment collection of the given type from the elevations of every input that
    ''' affects it. Dims, materials, jackets, vertical stiffeners, flare, baseplate and chair always
    ''' contribute; Weight, Analysis and Lift add refractory; Analysis and Lift add the remaining
    ''' attachments, loads, supports, guys, breaches, nozzles, shape-factor overrides, dead-load
    ''' masses and two-thirds height. Any exception yields an empty collection.
    ''' </summary>
    Public Function Sequence(ByVal SequenceType As String) As ClsRisElem_Collection
        Try
            ' 0 is seeded so the list always reaches the base before filtering.
            Dim List_Elev As New List(Of Double) From {0}

            'Stack Dims and Matl and all RisElems
            List_Elev.AddRange(Dims.List_Elevs(SequenceType))
            List_Elev.AddRange(ListElevations(Of ClsRisMatl)(RisMatls))
            ' Only items implementing IElevations contribute; others are skipped by the type
            ' filter.
            List_Elev.AddRange(New Object() {Jackets, StiffVerticals, Flare, Baseplate, SupportChair}.Where(Function(x) TypeOf x Is IElevations).SelectMany(Function(x) CType(x, IElevations).List_Elev))

            If {"Weight", "Analysis", "Lift"}.Contains(SequenceType) Then
                List_Elev.AddRange(Refractory.List_Elev)

            End If
            If {"Analysis", "Lift"}.Contains(SequenceType) Then

                List_Elev.Add(RefElevs.Encl_Elev)
                ' A break at two-thirds of Ht is always added for Analysis and Lift.
                List_Elev.Add(2 * Ht / 3)
                List_Elev.AddRange(ListElevations(Of ClsFieldWeld)(FieldWelds))
                List_Elev.AddRange(ListElevations(Of ClsPressure)(Pressures))
                List_Elev.AddRange(ListElevations(Of ClsSupport)(Supports))
                List_Elev.AddRange(New Object() {ExtLoads, StrucFlanges, RiserStiffRings, Ladders, Platforms, Piping, GenAttachUni, GenAttachConc, Strakes, TLDs, TMDs, Baseplate, SupportChair, Floor}.Where(Function(x) TypeOf x Is IElevations).SelectMany(Function(x) CType(x, IElevations).List_Elev))
                List_Elev.AddRange(GuySys.List_Elev)
                List_Elev.AddRange(BreachCol.CombinedBreachAndNozzle(NozzleCol).List_Elev(SequenceType))

                List_Elev.AddRange(NozzleCol.List_Elev1(SequenceType))

                If Codes.Shape_Factors.Override_Riser Then List_Elev.AddRange(Codes.Shape_Factors.ShapeFactorCol.List_Elev)

                ' Reading RisMasses fills the level-0 weight cache if it is empty, so weights may
                ' be computed during sequencing.
                Dim MembersCol = RisMasses
                If MembersCol.HasItems Then List_Elev.AddRange(MembersCol.Select(Function(risMembJointLoad) risMembJointLoad.Elev))
            End If

            If {"Lift"}.Contains(SequenceType) Then List_Elev.AddRange(StackSys.Lift.List_Elev())
            If StackSys.Liner.Include Then List_Elev.AddRange(ListElevations(Of ClsSupport)(StackSys.Liner.Supports))

            ' Sorted descending so index 0 is the top and each entry's next neighbour is the
            ' elevation just below it.
            List_Elev.Sort(Function(x, y) y.CompareTo(x))
            ' Negatives go, entries just above BottomElevation that ElevMatch it go, and anything
            ' above Ht or below BottomElevation goes, leaving the range from BottomElevation to
            ' Ht; near-duplicates then collapse.
            List_Elev.RemoveAll(Function(x) x < 0)
            List_Elev.RemoveAll(Function(x) x > BottomElevation AndAlso ElevMatch(x, BottomElevation))
            List_Elev.RemoveAll(Function(x) x > Ht)
            List_Elev.RemoveAll(Function(x) x < BottomElevation)
            RemoveMatchingElevations(List_Elev)

            ' For Analysis, walks down the list and inserts a point Element_Size below any entry
            ' whose gap to the next exceeds Element_Size, so no segment is longer. Example: [100,
            ' 40] with Element_Size 25: 75 is inserted, then 50; 50 − 40 = 10 fits and n reaches
            ' Count − 2, so the loop ends with [100, 75, 50, 40].
            If {"Analysis"}.Contains(SequenceType) Then
                If List_Elev.Count > 0 Then
                    Dim n As Integer = 0
                    Dim ExitLoop As Boolean = False
                    Do
                        Dim El_0 = List_Elev(n)
                        ' Past the last entry the lower neighbour is taken as 0.
                        Dim El_neg = If(List_Elev.Count >= n + 2, List_Elev(n + 1), 0)
                        Dim Diff = El_0 - El_neg
                        If Diff > StackSys.Settings.Element_Size Then
                            Dim El_Ins = El_0 - StackSys.Settings.Element_Size
                            List_Elev.Insert(n + 1, El_Ins)
                        ElseIf n = List_Elev.Count - 2 Or El_neg.IsEqual(BottomElevation, 0.01) Then
                            ExitLoop = True
                        End If
                        n += 1
                    Loop Until ExitLoop
                End If
            End If

            ' The bottom elevation itself is removed, leaving one entry per segment top.
            List_Elev.RemoveAll(Function(x) x.IsEqual(BottomElevation, 0.01))
            RemoveMatchingElevations(List_Elev)

            Return CreateRisElemCollection(List_Elev)
        Catch ex As Exception
            Return New ClsRisElem_Collection()
        End Try
    End Function

    ''' <summary>
    ''' Expects a descending list; when two neighbours ElevMatch, the second one is removed and the
    ''' same index is compared again, so a run of matches collapses to its first entry.
    ''' </summary>
    Private Sub RemoveMatchingElevations(ByVal List_El As List(Of Double))
        If List_El.Count > 1 Then
            Dim i As Integer = 0
            Do
                Try
                    If ElevMatch(List_El(i), List_El(i + 1)) Then
                        List_El.RemoveAt(i + 1)
                    Else
                        i = i + 1
                    End If
                Catch ex As Exception

                End Try
            Loop Until i = List_El.Count - 1

        End If
    End Sub


    ''' <summary>
    ''' Turns sorted top elevations into segments, looking up OD in feet, thickness and corrosion in
    ''' inches, material and pressure at each elevation. Processing stops at the first zero
    ''' elevation. On any exception master users see the details and an empty collection with Parent
    ''' set is returned.
    ''' </summary>
    Public Function CreateRisElemCollection(ByVal List_El As List(Of Double)) As ClsRisElem_Collection
        Try
            Dim RisElems = New ClsRisElem_Collection With {.Parent = Me}
            Dim ErrorPresent As Boolean = False
            For J As Integer = 0 To List_El.Count - 1
                Dim Elevation As Double = List_El(J)
                Dim OD As CommonUnit = Dims.FindOD(Elevation, 0.0F).Feet
                Dim Thk As CommonUnit = Dims.FindThk(Elevation, False, 0.0F).Inches
                Dim Cor As CommonUnit = Dims.FindCor(Elevation, 0.0F).Inches
                Dim Matl As ClsRisMatl = RisMatls.FindMatl(Elevation)
                Dim Press As ClsPressure = Pressures.Find_Press(Elevation)

                ' The lookups above run before this check and before the snapping below, so they
                ' use the unsnapped elevation.
                If Elevation.IsZero(0.0001) Then Exit For

                ' Warns once per call about corrosion exceeding thickness; later offending
                ' elevations are not reported, and the segment is still created.
                If Cor > Thk And Not ErrorPresent Then

                    ValretroBox.Show($"At Elev {Unit.Elevation.Flex3.SendStrToForm(Elevation, True, True)}  there Is a thickness of {Unit.Length.In_mm.SendStrToForm(Thk, True)} And a corrosion allowance of {Unit.Length.In_mm.SendStrToForm(Cor, True)}. This can't be correct, the thickness must be > corrosion.  Please check input values.")
                    ErrorPresent = True
                End If
                Dim Dist As Double = 0.0F
                Dim WeldThk As Double = 0.0F
                Dim NozBlock_VStiff_WidthMax As Double = 0.0F

                ' Elevations within ElevMatch tolerance of a jacket, vertical stiffener or
                ' external refractory end are snapped to that exact end, so segment tops line up
                ' with attachment edges. Each item also widens elevations inside its range (bottom
                ' exclusive, top inclusive).
                For Each Jacket As ClsJacket In Jackets
                    With Jacket
                        If ElevMatch(Elevation, .TopElev) Then Elevation = .TopElev
                        If ElevMatch(Elevation, .ElevBot) Then Elevation = .ElevBot
                        ' Jacket Dist is used as is; the largest covering jacket wins.
                        If .Dist > 0 And Elevation <= .TopElev And Elevation > .ElevBot Then Dist = Math.Max(.Dist, Dist)
                    End With
                Next

                For Each StiffVer In StiffVerticals

                    With StiffVer

                        If ElevMatch(Elevation, .TopElev) Then Elevation = .TopElev
                        If ElevMatch(Elevation, .ElevBot) Then Elevation = .ElevBot

                        ' Only stiffeners with zero shape factor widen the section; depth / 12
                        ' converts inches to feet.
                        If .Shape_Fac.IsZero(0.0001) And Elevation <= .TopElev And Elevation > .ElevBot Then
                            NozBlock_VStiff_WidthMax = Math.Max(.Depth() / 12, NozBlock_VStiff_WidthMax)
                        End If

                    End With

                Next
                Dim ref As ClsRefractory
                If Refractory.Count > 0 Then
                    For Each ref In Refractory
                        With ref
                            ' Only external refractory with a positive top counts; thickness / 12
                            ' converts to feet.
                            If .TopElev > 0 Then
                                If .Location = "External" Then
                                    If ElevMatch(Elevation, .TopElev) Then Elevation = .TopElev
                                    If ElevMatch(Elevation, .ElevBot) Then Elevation = .ElevBot
                                    If Elevation <= .TopElev And Elevation > .ElevBot Then WeldThk = Math.Max(WeldThk, .Thickness / 12)
                                End If
                            End If
                        End With
                    Next

                End If
                ' Only the largest widening counts, added on both sides. Example: OD 10 ft, jacket
                ' Dist 0.5, stiffener depth 9 in (0.75 ft), no refractory: OD_Calc = 10 + 2 × 0.75
                ' = 11.5.
                Dim WeldingMax = {WeldThk, Dist, NozBlock_VStiff_WidthMax}.Max()
                Dim OD_Calc = CType((OD + 2 * WeldingMax), Object)

                With Matl
                    Dim WindAreas_Tmp As New ClsWindArea
                    ' OD_Calc is passed beside the plain OD; material strengths and moduli go in
                    ' as PSI and temperatures as °F.
                    RisElems.Add(New ClsRisElem(Elevation, OD, Thk, Cor, .Density, .Fyh.PSI, .Fyc.PSI, .Fuh.PSI, .Fuc.PSI, .Eh.PSI, .Ec.PSI, .AlphahValue, .AlphacValue, .Sah.PSI, .Sac.PSI, .Th.Fahrenheit, .Tc.Fahrenheit, StackSys.Settings.InstallationTemperature, Press.Pressure, Press.Circ_Joint_Eff, Press.Long_Joint_Eff, OD_Calc, WindAreas_Tmp, .MatlSpec, Dims.DiameterCol.GlobalDiaType))

                End With
            Next
            Return RisElems
        Catch ex As Exception
            If IsValretroMasterUser Then ValretroBox.Show(ex.Message & Environment.NewLine & Environment.NewLine & ex.StackTrace.ToString)
            Return New ClsRisElem_Collection With {.Parent = Me}
        End Try
    End Function

    Public Function IsPressure() As Boolean
        Return Pressures.Count > 0 AndAlso Pressures.IsPressure
    End Function
    Public Function IsGuyed() As Boolean
        Return GuySys.NumGuys > 0
    End Function
    ''' <summary>
    ''' True when lined segments cover at least 90% of the height. Example: Ht 100 with lined
    ''' lengths totalling 92 gives 0.92, so True.
    ''' </summary>
    Public Function IsLined() As Boolean
        Dim OutputInfo = New ClsOutput_Collection
        Dim Member_Col = New ClsRisMembJointLoad_Collection
        Dim TotalLiningLen As Double = RisElems.Where(Function(x) x.Lined).Sum(Function(risElem) RisElems.RisLen(risElem))
        Return TotalLiningLen / Ht >= 0.9

    End Function
    Public Function IsSpring() As Boolean
        Return Supports.SpringCount > 0 Or GuySys.DMSets.IsSpring
    End Function

    ''' <summary>
    ''' Collects nozzle loads for the weight breakdown. For each nozzle, every distinct load type
    ''' other than None gets its worst dead weight from Global_Worst_DeadWt, and loads whose Fy
    ''' equals it within 0.01 are flagged IsWorstWeight. Every load receives NomDiaDual before the
    ''' filter; only typed loads are added, with the nozzle as Parent.
    ''' </summary>
    Private Function NozzleLoadCol() As ClsNozzleLoad_Collection
        Dim NozzleLoad_Col As New ClsNozzleLoad_Collection With {.Parent = Me}
        ' The null-conditional yields Nothing when NozzleCol is Nothing, which the If treats as
        ' False.
        If NozzleCol?.HasItems Then
            For Each _Nozzle In NozzleCol
                With _Nozzle
                    Dim Unique_Loads = .NozLoads.Where(Function(x) x.LoadType <> "None").Select(Function(x) x.LoadType).Distinct.ToList
                    If Unique_Loads.Any Then
                        Dim Max_Fy = Unique_Loads.ToDictionary(Function(lt) lt, Function(lt) .NozLoads.Global_Worst_DeadWt(_Nozzle, lt))
                        For Each Noz_Load In .NozLoads()
                            Noz_Load.NomDiaDualOverride = .NomDiaDual
                            If Noz_Load.LoadType.In(Unique_Loads) Then
                                If Max_Fy(Noz_Load.LoadType).Fy.IsEqual(Noz_Load.Fy, 0.01) Then Noz_Load.IsWorstWeight = True
                                NozzleLoad_Col.Add(Noz_Load)
                                NozzleLoad_Col.Last.Parent = _Nozzle

                            End If
                        Next
                    End If
                End With
            Next
        End If
        Return NozzleLoad_Col
    End Function

    ''' <summary>
    ''' Nothing when StackSys is Nothing.
    ''' </summary>
    Private Function Codes() As ClsCodes
        Return StackSys?.Codes
    End Function

    Public Function IsRiser() As Boolean Implements IRiser.IsRiser
        Return Dims.IsRiser
    End Function

    ''' <summary>
    ''' Reference comparison: True only for the riser object held as StackSys.Riser;
    ''' EntitiesLayerUpdate passes this to LayerDraw.
    ''' </summary>
    Public Function IsMainRiser() As Boolean
        Return StackSys.Riser Is Me
    End Function

    ''' <summary>
    ''' Weight cache keyed by load type. It is filled on the first read and otherwise rebuilt only
    ''' by CalcWeightSummary, so the TOCLevel of whichever call fills it applies to all later reads.
    ''' </summary>
    Private _Weights As Dictionary(Of String, WeightDetailsCollection)
    Default Public ReadOnly Property Weights(ByVal TOCLevel As Integer) As Dictionary(Of String, WeightDetailsCollection)
        Get
            If Not _Weights.HasItems Then
                WeightsUpdate(TOCLevel)
            End If
            Return _Weights
        End Get
    End Property

    ''' <summary>
    ''' Components asked for weights, or Nothing when the weight segments are empty. The shell part
    ''' is cut at the flare base when a flare type other than NONE exists.
    ''' </summary>
    Private ReadOnly Property WeightComponentList As IEnumerable(Of IStackWeight)
        Get
            Dim StackHt = If(Flare?.Type.NotIn({"NONE"}), Ht - Flare.FlareLength.Feet, Ht)
            Return If(RisElemsWt.HasItems, New IStackWeight() {RisElemsWt.GetRisElems(StackHt, BottomElevation), StiffVerticals, Ladders, Platforms, RiserStiffRings, Piping, Refractory, Jackets, Flare, TLDs, TMDs, Strakes, Baseplate, SupportChair, StrucFlanges, GuySys.GuyLugs(), GuySys, BreachCol, NozzleCol, NozzleLoadCol(), GenAttachUni, GenAttachConc, ExtLoads, Floor}, Nothing)
        End Get
    End Property
    ''' <summary>
    ''' Build the key weight breakdown summary
    ''' </summary>
    ''' <param name="TOCLevel"></param>
    Private Sub WeightsUpdate(ByVal TOCLevel As Integer)
        ' The cache is replaced before the early exit, so with no components it becomes empty and
        ' the next Weights read tries again.
        _Weights = New Dictionary(Of String, WeightDetailsCollection)
        If WeightComponentList Is Nothing Then Exit Sub
        For Each Weight In WeightComponentList
            ' Sub-tables are requested one level below TOCLevel; entries that are Nothing or zero
            ' weight are dropped, and the rest are grouped by load type in component order.
            Dim WeightDict = Weight.Weights(TOCLevel + 1)
            If WeightDict IsNot Nothing AndAlso WeightDict.Count > 0 Then
                For i = 0 To WeightDict.Count - 1
                    With WeightDict.ElementAt(i)
                        If .Value IsNot Nothing AndAlso .Value.Weight.IsNotZero Then
                            Dim LoadType As String = .Key
                            If _Weights.ContainsKey(LoadType) Then
                                _Weights(LoadType).Add(.Value)
                            Else
                                Dim _WeightDetailsCollection = New WeightDetailsCollection From {.Value}
                                _WeightDetailsCollection.Parent = Me
                                _Weights.Add(LoadType, _WeightDetailsCollection)
                            End If

                        End If
                    End With

                Next
            End If

        Next


    End Sub

    ''' <summary>
    ''' Forces a fresh weight cache, then emits tables for each load type present at level 0,
    ''' recording totals and per-component weight and centre of gravity in CheckOut.
    ''' </summary>
    Public Function CalcWeightSummary(ByVal TOCLevel As Integer, ByVal CheckOut As ClsCheckOutput_Collection) As ClsOutput_Collection
        WeightsUpdate(TOCLevel)
        Dim OutputInfo = New ClsOutput_Collection

        For Each LoadType In GetLoadTypes()
            OutputInfo.Add(WeightOutput(TOCLevel, LoadType, CheckOut))
        Next

        Return OutputInfo
    End Function

    Private Function WeightOutput(ByVal TOCLevel As Integer, ByVal LoadType As String, ByVal Checkout As ClsCheckOutput_Collection) As ClsOutput_Collection
        Dim OutputInfo = New ClsOutput_Collection

        If WeightsValid(LoadType) Then
            ' Me(TOCLevel) returns the cache just filled; the level argument matters only when the
            ' cache is empty.
            Dim Weight_Col = Me(TOCLevel)(LoadType)
            OutputInfo.Add(Weight_Col.WeightTables(TOCLevel, LoadType))
            Checkout.Add($"Weight|{LoadType}|Total", Weight_Col.Weight)
            Checkout.Add($"COG|{LoadType}|Total", Weight_Col.COG())
            For Each _Weight As WeightDetails In Weight_Col
                Checkout.Add($"Weight|{LoadType}|{_Weight.StackComponent}", _Weight.Weight)
                Checkout.Add($"COG|{LoadType}|{_Weight.StackComponent}", _Weight.COG)
            Next
        End If


        Return OutputInfo
    End Function
    ''' <summary>
    ''' True only when the load type exists and has at least one component.
    ''' </summary>
    Private Function WeightsValid(ByVal LoadType As String) As Boolean
        Dim WeightDict_TOCLevel0 = Me(0)
        Return WeightDict_TOCLevel0.ContainsKey(LoadType) AndAlso WeightDict_TOCLevel0(LoadType).HasItems

    End Function

    Private Function GetLoadTypes() As IEnumerable(Of String)
        Return Me(0).Select(Function(x) x.Key).ToList.AsEnumerable
    End Function

    ''' <summary>
    ''' Splits the dead weight into lifting sections at structural flanges and field welds, with 0
    ''' and Ht as outer limits, and tabulates each section's length, weight and centre of gravity
    ''' plus a per-component breakdown. Returns Nothing when there are no flanges or welds, or on
    ''' any exception.
    ''' </summary>
    Public Function WeightLiftingSections(ByVal TOCLevel As Integer) As ClsOutput_Collection
        Try
            Dim List_H As New List(Of Double)
            Dim List_Length As New List(Of Double)
            Dim List_TransitionElev As New List(Of Object)
            Dim List_TransitionElevBot As New List(Of Object)
            Dim List_CenterElev As New List(Of Object)
            Dim List_Weight As New List(Of Double)
            Dim List_LiftElem As New List(Of String)
            If StrucFlanges.Count > 0 Or FieldWelds.Count > 0 Then
                Dim List_Transition As New List(Of Double)
                List_Transition.AddRange((StrucFlanges.Select(Function(SF) SF.Elevation)))
                List_Transition.AddRange((FieldWelds.Select(Function(FW) FW.Elevation)))
                ' Adding 0 and Ht without duplicates and sorting gives the boundaries. Example:
                ' flange at 40, weld at 70, Ht 100: [0, 40, 70, 100], giving sections 0–40, 40–70
                ' and 70–100.
                List_Add_Unique_Object(List_Transition, Ht)
                List_Add_Unique_Object(List_Transition, 0)
                List_Sort_Ascending(List_Transition)

                For J As Integer = 0 To List_Transition.Count - 2
                    List_TransitionElev.Add(List_Transition(J + 1))
                    List_TransitionElevBot.Add(List_Transition(J))
                Next

                ' Relies on a Dead entry in the weight cache; a missing key throws and the method
                ' returns Nothing.
                Dim WtTbl = Me(TOCLevel)

                Dim StackCompList As List(Of String) = CType(WtTbl("Dead").StackComponentList, List(Of String))

                Dim WeightTbl_LiftType As List(Of Double) = WtTbl("Dead").WeightList(StackCompList)
                Dim List_Lift As New List(Of List(Of Double))

                For i As Integer = 0 To List_TransitionElev.Count - 1
                    Dim Elev_Tr = List_TransitionElev(i)
                    Dim Elev_TrBot = List_TransitionElevBot(i)

                    ' Extract gives the dead weights between the section's top and bottom;
                    ' WeightList orders them by StackCompList.
                    Dim Weight_SingleLift = WtTbl("Dead").Extract(Elev_Tr, Elev_TrBot)
                    List_Weight.Add(Weight_SingleLift.Weight)
                    List_CenterElev.Add(Weight_SingleLift.COG)

                    List_LiftElem.Add((i + 1).ToString)

                    List_Length.Add(Elev_Tr - Elev_TrBot)

                    List_Lift.Add(Weight_SingleLift.WeightList(StackCompList))
                Next
                ' Total row: blank top and centre of gravity, lowest bottom, summed length and
                ' summed weight.
                List_LiftElem.Add("Total")

                List_TransitionElev.Add("")
                List_TransitionElevBot.Add(List_TransitionElevBot.ToListOfDouble.Min)
                List_Length.Add(List_Length.Sum)
                List_Weight.Add(List_Weight.Sum)
                List_CenterElev.Add("")

                ' Each section's component list gains its own sum as a last row, matching the
                ' grand total appended to WeightSum_TotALL, so the breakdown has one row per
                ' component plus Total.
                For i As Integer = 0 To List_Lift.Count - 1
                    List_Lift(i).Add(List_Lift(i).Sum)
                Next
                Dim WeightSum_TotALL As New List(Of Double)
                ' WeightSum_TotALL(i) sums component i across all sections.
                For i As Integer = 0 To StackCompList.Count - 1
                    Dim Weight_total As Double = 0
                    For j As Integer = 0 To List_Lift.Count - 1
                        Weight_total += List_Lift(j)(i)

                    Next

                    WeightSum_TotALL.Add(Weight_total)
                    List_H.Add(Weight_total - WeightTbl_LiftType(i))


                Next
                WeightSum_TotALL.Add(WeightSum_TotALL.Sum)

                Dim OutputInfo = New ClsOutput_Collection

                Dim ClsTableData As New Reports.Add.ClsTableData(Me, TOCLevel, $"{Name}Weight Lifting Sections", $"{Name}Weights of Each Lifting Section", "", True, True, True)
                With ClsTableData
                    .Cols.AddStrings(List_LiftElem, "Lift Section", "Number", System.Windows.HorizontalAlignment.Center)
                    .Cols.AddCol("Elev", "Bottom", Unit.Elevation.Places3, 2, 1, List_TransitionElevBot)
                    .Cols.AddCol("Elev", "Top", Unit.Elevation.Places3, 2, 1, List_TransitionElev)
                    .Cols.AddDouble("Section", "Length", Unit.Length.Ft_m_3places, List_Length)
                    .Cols.AddCol("Elev", "Center of Gravity", Unit.Elevation.Places3, 2, 1, List_CenterElev)
                    .Cols.AddDouble("Weight", "", Unit.Weight.Lb_Kg.Places0, List_Weight)
                End With
                OutputInfo.Add(ClsTableData.Output())

                Dim ClsTableData2 As New Reports.Add.ClsTableData(Me, TOCLevel, $"{Name}Lift Weight Breakdown", $"{Name}Lifting Weight Detailed Breakdown", "", True, True, True)
                With ClsTableData2
                    .Cols.AddStrings(StackCompList, "Stack", "Component", System.Windows.HorizontalAlignment.Left)
                    For i As Integer = 0 To List_Lift.Count - 1
                        .Cols.AddDouble("Lift", $"# {i + 1}", Unit.Weight.Lb_Kg.Places0, List_Lift(i))
                    Next
                    .Cols.AddDouble("Total", "Weight", Unit.Weight.Lb_Kg.Places0, WeightSum_TotALL)
                End With
                OutputInfo.Add(ClsTableData2.Output())
                Return OutputInfo
            Else
                Return Nothing
            End If
        Catch ex As Exception
            If IsValretroMasterUser Then Diagnostics.Debugger.Break()
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Returns the per-segment values of the chosen area as objects with a formatted total appended
    ''' last; the total weights each value by the segment length in feet.
    ''' </summary>
    Private Function WindArea(ByVal selector As Func(Of ClsRisElem, Double)) As List(Of Object)
        Dim AreaValues As IEnumerable(Of Double) = RisElems.Select(selector)
        Dim FtValues = RisElems.Select(Function(x) x.Length.Feet)
        Dim Zipped = AreaValues.Zip(FtValues, Function(selected, length) selected * length)
        Dim AreaSelected = AreaValues.ToListOfObject
        Dim AreaAdder As Double = Zipped.Sum
        Dim AreaTotal As String = Unit.Area.Ft_m_2place.SendStrToForm(AreaAdder)
        AreaSelected.Add(AreaTotal)
        Return AreaSelected
    End Function
    ''' <summary>
    ''' Fills each analysis segment's riser shape factor, riser area per unit length and
    ''' ladder/platform shape factor. Segments whose top lies above 1.01 × the flare base (Ht −
    ''' FlareLength) use flare geometry; the rest use the segment's WindOD.
    ''' </summary>
    Public Sub BuildWindAreaCF()
        For Each RisElem In RisElems
            With RisElem
                Dim WindAreas_Tmp = .WindAreas
                Dim TopElev = .TopElev
                Dim BotElev = .ElevBot
                ' Cf_Neg is the shape factor for one fixed small diameter, the same value as the
                ' 1.315 / 12 used in the SINGLE branch, and applies to pilot lines and multi-point
                ' tips.
                Dim Cf_Neg As Parameter = Codes.Shape_Fac_Riser(TopElev, BotElev, 0.10958333333333332, Ht, RisElems, Name, StiffVerticals)

                With Flare
                    If .Type = "SINGLE" And TopElev > 1.01 * (Ht - .FlareLength.Feet) Then
                        WindAreas_Tmp.Cf_Riser = CDbl(Codes.Shape_Fac_Riser(TopElev, BotElev, .Barrel_OD.Feet, Ht, RisElems, Name, StiffVerticals))
                        ' SINGLE: barrel diameter times its factor, plus two lines per pilot at
                        ' the small diameter.
                        WindAreas_Tmp.Riser = WindAreas_Tmp.Cf_Riser * .Barrel_OD.Feet + Cf_Neg * .Pilots.All * 2 * 1.315 / 12
                    ElseIf .Type = "MULTI" And TopElev > 1.01 * (Ht - .FlareLength.Feet) Then

                        WindAreas_Tmp.Cf_Riser = CDbl(Codes.Shape_Fac_Riser(TopElev, BotElev, .Barrel_OD.Feet, Ht, RisElems, Name, StiffVerticals))
                        ' MULTI: barrel, pilot and tip areas are each taken over their lengths,
                        ' summed and divided by FlareLength to give an area per unit length.
                        Dim WindAreaPt1 = WindAreas_Tmp.Cf_Riser * .Barrel_OD.Feet * .Barrel_Len.Feet
                        Dim WindAreaPt2 = Cf_Neg * .Pilots.All * 2 * 0.10958333333333332 * .FlareLength.Feet
                        Dim WindAreaPt3 = Cf_Neg * .Multi_Point_OD.Feet * .Multi_Point_Num.All * (.FlareLength.Feet - .Barrel_Len.Feet)
                        Dim WindAreasTotal = WindAreaPt1 + WindAreaPt2 + WindAreaPt3
                        WindAreas_Tmp.Riser = WindAreasTotal / .FlareLength.Feet
                    Else
                        WindAreas_Tmp.Cf_Riser = CDbl(Codes.Shape_Fac_Riser(TopElev, BotElev, RisElem.WindOD, Ht, RisElems, Name, StiffVerticals))
                        WindAreas_Tmp.Riser = RisElem.WindOD * WindAreas_Tmp.Cf_Riser
                    End If

                End With
                WindAreas_Tmp.Cf_LandP = Codes.Shape_Fac_LandP(TopElev)

            End With
        Next
    End Sub

    ''' <summary>
    ''' Summary of % wind area of all riser elements with areas.
    ''' However, in gen riser Ht zero it doesn't make sense to show areas of 
    ''' stairs, stiffeners, which will be on the same elevation (def zero) of each other....
    ''' </summary>
    ''' <param name="TOCLevel"></param>
    ''' <returns></returns>
    Public Function WindAreaSummary(ByVal TOCLevel As Integer) As ClsOutput_Collection
        ' Only risers named "Stack " or "Liner " produce this table; others return an empty
        ' collection.
        If Name.NotIn({"Stack ", "Liner "}) Then Return New ClsOutput_Collection()
        Dim _WindAreas() As Object = {Ladders, Platforms, Me.Piping, GenAttachUni, GenAttachConc, Strakes, TLDs, TMDs, Baseplate, SupportChair}

        ' Order matters: riser factors are built, attachments push their areas into the segments,
        ' then segments at or below the enclosure elevation are shielded before the table reads
        ' anything.
        BuildWindAreaCF()
        _WindAreas.Type(Of IWindArea).ForEach(Sub(x) x.UpdateWindArea())
        RisElems.Where(Function(x) x.Elevation <= RefElevs.Encl_Elev).ForEach(Sub(x) x.WindAreas.ShieldWindArea())

        Dim Top = RisElems.TableList(Function(x) x.TopElev, $"Total Areas{Chr(13)} {Unit.Area.Ft_m_2place.UnitParenthesis()}")
        Dim Bot = RisElems.TableList(Function(x) x.ElevBot)
        Dim Cf = RisElems.Select(Function(x) x.WindAreas.Cf_Riser)

        Dim Riser = WindArea(Function(x) x.WindAreas.Riser)
        Dim Ladder = WindArea(Function(x) x.WindAreas.Ladder)
        Dim Platform = WindArea(Function(x) x.WindAreas.Platform)
        Dim Piping = WindArea(Function(x) x.WindAreas.Piping)
        Dim Attach = WindArea(Function(x) x.WindAreas.Attach)
        Dim TotUni = RisElems.Select(Function(x) x.WindAreas.Total)
        ' Per-segment total area times segment length in feet.
        Dim Total = RisElems.TableList(Function(x) x.Length.Feet * x.WindAreas.Total)

        Dim OutputInfo = New ClsOutput_Collection

        Dim ClsTableData As New Reports.Add.ClsTableData(Me, TOCLevel, $"{RiserType}Wind Area Summary", Nothing, "", True, True, True)
        With ClsTableData
            .Cols.AddCol("Top", "Elevation", Unit.Elevation.Places3, Top)
            .Cols.AddDouble("Bottom", "Elevation", Unit.Elevation.Places3, Bot)

            .Cols.AddDouble("Shape Fac", "Riser", Unit.[None].Places3, Cf)

            .Cols.AddCol("Riser", "Area", Unit.WindArea, Riser)
            .Cols.AddCol("Ladder", "Area", Unit.WindArea, Ladder)
            .Cols.AddCol("Platform", "Area", Unit.WindArea, Platform)
            .Cols.AddCol("Piping", "Area", Unit.WindArea, Piping)
            .Cols.AddCol("Attach", "Area", Unit.WindArea, Attach)
            .Cols.AddDouble("Tot Uni", "Area", Unit.WindArea, TotUni)
            .Cols.AddDouble("Total", "Area", Unit.Area.Ft_m_2place, Total)
            If RefElevs.Encl_Elev > 0 Then
                Dim _Elev1 = Unit.Length.Ft_m_3places.SendStrToForm(RefElevs.Encl_Elev, True)
                Dim _Elevation0 = Unit.Length.Ft_m_3places.SendStrToForm(0, True)
                .Notes.AddLine($"Shielded from Wind (100%): between {_Elev1} and {_Elevation0}.")
            End If

        End With
        OutputInfo.Add(ClsTableData.Output())
        ' Each attachment implementing IWindArea then adds its own table one level deeper.
        _WindAreas.Type(Of IWindArea).ForEach(Sub(x) OutputInfo.Add(x.OutputWindArea(TOCLevel + 1)))
        Return OutputInfo
    End Function

    ''' <summary>
    ''' Not serialized; the property creates a new UCEyeshot3D on first read if none has been set.
    ''' </summary>
    <NonSerialized()> Private _Eyeshot3D As UCEyeshot3D
    Public Property Eyeshot3D As UCEyeshot3D
        Get
            If _Eyeshot3D Is Nothing Then _Eyeshot3D = New UCEyeshot3D()
            Return _Eyeshot3D
        End Get
        Set(Value As UCEyeshot3D)
            _Eyeshot3D = Value
        End Set
    End Property

    Public Sub Eyeshot3DSet(ByVal _Eyeshot3D As UCEyeshot3D) Implements IRiser.Eyeshot3DSet
        Eyeshot3D = _Eyeshot3D
    End Sub

    ''' <summary>
    ''' Every drawable part of the riser; EntitiesChanged and Layers iterate this list.
    ''' </summary>
    Public Function RiserSubItems() As IEnumerable(Of IEyeshotEntity) Implements IRiser.RiserSubItems
        Dim EntityList_Sub = New List(Of IEyeshotEntity) From {Dims, Supports, GuySys, RiserStiffRings, StiffVerticals, GenAttachUni, GenAttachConc, Refractory, Piping, Jackets, Flare, ExtLoads, Ladders, Platforms, FieldWelds, StrucFlanges, Baseplate, SupportChair, BreachCol, NozzleCol, Floor, Strakes, TMDs, TLDs, DampPad}

        Return EntityList_Sub

    End Function
    ''' <summary>
    ''' Redraws a part's layer when either the riser or that part is flagged. Only the part's flag
    ''' is cleared, and only after a non-empty list is drawn; an empty list leaves it set. Errors
    ''' break into the debugger for master users only.
    ''' </summary>
    Public Sub EntitiesLayerUpdate(ByVal EyeshotEntity As IEyeshotEntity) Implements IRiser.EntitiesLayerUpdate
        If EntitiesChanged = True OrElse EyeshotEntity.EntitiesChanged = True Then
            Try
                Dim Entities As EntityList = EyeshotEntity.Entities()
                If Entities.HasItems Then

                    Eyeshot_Methods.LayerDraw(Eyeshot3D.VPDesign, EyeshotEntity.Layer, Entities, IsMainRiser())

                    EyeshotEntity.EntitiesChanged = False
                End If
            Catch ex As Exception
                If IsValretroMasterUser Then Diagnostics.Debugger.Break()
            End Try

        End If

    End Sub
    Private _EntitiesChanged As Boolean
    ''' <summary>
    ''' Setting the flag writes the same value to every sub-item, so marking the riser marks all its
    ''' parts for redraw.
    ''' </summary>
    Public Property EntitiesChanged As Boolean Implements IRiser.EntitiesChanged
        Get
            Return _EntitiesChanged
        End Get
        Set(value As Boolean)
            _EntitiesChanged = value
            For Each Entity In RiserSubItems()
                Entity.EntitiesChanged = value
            Next

        End Set
    End Property

    ''' <summary>
    ''' Fixed riser layers first, then the main and elevation layers of each visible sub-item;
    ''' duplicates are kept.
    ''' </summary>
    Public Function Layers() As IEnumerable(Of String) Implements IRiser.Layers
        Dim StrList = New List(Of String) From {Layer,
            "Elevations Stack",
            "Thickness",
            "Dimensions",
            "Material"
        }

        For Each Ent In RiserSubItems()
            If Ent.Visible Then
                If Ent.Layer IsNot Nothing Then StrList.Add(Ent.Layer)
                If Ent.LayerElevations IsNot Nothing Then StrList.Add(Ent.LayerElevations)
            End If
        Next

        Return StrList
    End Function
    ''' <summary>
    ''' Builds the shell as cones from the drawing segments, starting at the segment whose top
    ''' matches the stack height below any flare. Returns an empty list when the riser is not
    ''' included or on error.
    ''' </summary>
    Public Overridable Function Entities_Riser(Optional ByVal Adjust As ClsEntitiesAdjust = Nothing) As EntityList
        Try
            Dim Entity_Col = New EntityList
            If Not Include Then Return Entity_Col
            ' Only the drawing set is resequenced here.
            SequenceAll(False, True, False)
            Dim StackHts As Double = If(UCase(Flare.Type) <> "NONE" AndAlso Flare.Type <> "0", Ht - Flare.FlareLength.Feet, Ht)

            Dim J As Integer
            ' If no segment matches, J stays 0 and drawing starts at the top segment.
            For i As Integer = 0 To RisElemsDwg.Count - 1
                Dim risElemDwg = RisElemsDwg(i)
                If ElevMatch(risElemDwg.Elevation, StackHts) Then
                    J = i
                    Exit For
                End If
            Next
            Dim K As Integer
            For K = J To RisElemsDwg.Count - 1
                Dim risElemDwg = RisElemsDwg(K)
                Dim StartOD As Double = risElemDwg.OD
                Dim StartThk As Double = risElemDwg.Thk
                Dim StartELev As Double = risElemDwg.Elevation
                Dim FinishOD As Double = RisElemsDwg.NextOrSame(risElemDwg).OD
                Dim FinishElev As Double = risElemDwg.ElevBot
                If StartOD > 0 And StartThk > 0 Then
                    ' A liner segment crossing BottomElevation is drawn down to that bottom and
                    ' ends the loop. A segment ending at zero with a baseplate is lifted by plate
                    ' thickness Tb, plus pad and leveling thickness when the vortex device is a
                    ' damping pad, and also ends the loop.
                    If RiserType = "Liner " AndAlso StartELev > BottomElevation AndAlso FinishElev < BottomElevation Then
                        Entity_Col.AddRange(DrawCone(StartOD, FinishOD, StartThk / 12, StartELev - BottomElevation, 0, BottomElevation, 0, RefElevs.Elev_Adj(), BreachCol, NozzleCol, Layer), Layer)
                        Exit For
                    ElseIf FinishElev.IsZero(0.0001) And Baseplate.BaseplateType <> "None" Then
                        ' In a Double-typed If, Nothing becomes 0, so there is no pad adder
                        ' otherwise.
                        Dim Len_Adder = If(StackSys.DampCriteria.Vortex_Device = "Damping Pad", DampPad.Pad_Thk + DampPad.Level_Thk, Nothing)
                        Entity_Col.Add(DrawCone(StartOD, FinishOD, StartThk / 12, StartELev - FinishElev, 0, FinishElev + RefElevs.Elev_Adj() + (Baseplate.Tb.Inches.Value + Len_Adder) / 12, 0), Layer)
                        Exit For
                    Else

                        Entity_Col.AddRange(DrawCone(StartOD, FinishOD, StartThk / 12, StartELev - FinishElev, 0, FinishElev, 0, RefElevs.Elev_Adj(), BreachCol, NozzleCol, Layer, Adjust), Layer)

                    End If
                End If
            Next
            Adjust?.TranslateOrigin(Entity_Col)
            Return Entity_Col
        Catch ex As Exception
            Return New EntityList
        End Try
    End Function
    ''' <summary>
    ''' Adds a diameter dimension at mid-height of each diameter entry above zero whose next entry
    ''' has the same or zero OD; the last entry pairs with elevation 0 and its own OD. Labels use
    ''' inches or mm when DiaUnitsSmall, otherwise feet or metres. Then a radial dimension and an
    ''' orientation label are added for every guy of each deadman set; errors return what was built
    ''' so far.
    ''' </summary>
    Public Function Entities_Dimensions() As EntityList
        Dim Entity_Col = New EntityList
        If Not Include Then Return Entity_Col
        Try
            With Dims.DiameterCol
                For j = 0 To .Count - 1
                    Dim RO_Dia As Boolean = False
                    With .Item(j)
                        Dim E1 As Double = .Elevation
                        Dim OD1 As Double = .Diameter
                        Dim E2 As Double
                        Dim OD2 As Double
                        If j + 1 > Dims.DiameterCol.Count - 1 Then
                            E2 = 0
                            OD2 = OD1
                        Else
                            With Dims.DiameterCol.Item(j + 1)
                                E2 = .Elevation
                                OD2 = .Diameter
                            End With
                        End If

                        If E1 > 0 And OD1.IsEqual(OD2, 0.01) Then RO_Dia = True
                        If E1 > 0 And OD2.IsZero(0.0001) Then RO_Dia = True
                        If RO_Dia Then
                            ' Example: entries at 100 and 60 with the same OD: the dimension sits
                            ' at elevation 80 plus Elev_Adj.
                            Dim El As Double = (E1 + E2) / 2 + RefElevs.Elev_Adj()

                            Dim p1 As New Point3D(-OD1 / 2, El, 0)
                            Dim p2 As New Point3D(OD1 / 2, El, 0)
                            Dim ptLocation As New Point3D(Eyeshot3D.LocDia, El * 1, 0)
                            Dim cota As New LinearDim(Plane.XY, p1, p2, ptLocation, Eyeshot3D.TextSize)
                            If Dims.DiameterCol.DiaUnitsSmall() Then
                                ' OD is in feet; × 12 gives inches for the small-unit label.
                                cota.TextOverride = $"{Unit.Length.In_mm.SendStrToForm(OD1 * 12, True)} {Dims.DiameterCol.GlobalDiaType}"
                            Else
                                cota.TextOverride = $"{Unit.Length.Ft_m_3places.SendStrToForm(OD1, True)} {Dims.DiameterCol.GlobalDiaType}"
                            End If
                            cota.ArrowheadSize = Eyeshot3D.ArrowSize
                            Entity_Col.Add(cota, "Dimensions")
                        End If
                    End With
                Next
            End With
            'Add in the Guying DM dims
            Dim NumDM As Integer = GuySys.NumDM
            For i = 1 To NumDM
                Dim GuysPerDM As Integer = GuySys.GuysPerSet
                For j = 1 To GuysPerDM
                    With GuySys.DMSets(i - 1)
                        Dim ArrowheadLetterLoc As Double = 0
                        ' Label position is the guy radius and orientation in the horizontal X–Z
                        ' plane, at the guy elevation.
                        Dim XArrowHeadLetter As Single = .Item(j - 1).Radius * Math.Cos(Utility.DegToRad(.Item(j - 1).Orientation))
                        Dim ZArrowHeadLetter As Single = .Item(j - 1).Radius * Math.Sin(Utility.DegToRad(.Item(j - 1).Orientation))

                        Dim YArrowHeadLetter As Single = .Item(j - 1).Elevation + RefElevs.Elev_Adj
                        Dim CircleText As New Circle(0, RefElevs.Elev_Adj(), 0, .Item(j - 1).Radius)
                        Dim x As Double = .Item(j - 1).Radius * Math.Cos(Utility.DegToRad(.Item(j - 1).Orientation + ArrowheadLetterLoc))
                        Dim z As Double = .Item(j - 1).Radius * Math.Sin(Utility.DegToRad(.Item(j - 1).Orientation + ArrowheadLetterLoc))
                        Dim _RadialDim2 = New RadialDim(CircleText, New Point3D(x / 2, RefElevs.Elev_Adj(), z / 2), Eyeshot3D.TextSize)
                        _RadialDim2.ArrowheadSize = Eyeshot3D.ArrowSize
                        _RadialDim2.TextOverride = Unit.Length.Ft_m_3places.SendStrToForm(Val(.Item(j - 1).Radius), True)
                        _RadialDim2.Plane = Plane.ZX
                        _RadialDim2.Translate(0, RefElevs.Elev_Adj(), 0)
                        Entity_Col.Add(_RadialDim2, "Dimensions")

                        Dim td As Double = .Item(j - 1).Orientation
                        Dim So As String = $"DM {Str(i)}-{Str(j)}: {td:0.0#} Degs"

                        Dim _Text1 = New Text(Plane.ZX, So, Eyeshot3D.TextSize, devDept.Eyeshot.Entities.Text.alignmentType.TopCenter) With {
                            .InsertionPoint = New Point3D(XArrowHeadLetter, YArrowHeadLetter, ZArrowHeadLetter)
                        }


                        Entity_Col.Add(_Text1, "Dimensions")
                    End With
                Next
            Next
        Catch ex As Exception
        End Try
        Return Entity_Col
    End Function
    ''' <summary>
    ''' One elevation marker per drawing-segment top plus one at 0, then markers from rings,
    ''' flanges, welds, platforms, nozzles, guy sets and floor; AddUnique prevents repeats.
    ''' </summary>
    Public Function Entities_Elevations() As ElevationEntities
        Dim EntityCol As New ElevationEntities
        If Not Include Then Return EntityCol
        Try
            If RisElemsDwg.Count > 0 Then
                Dim EntityColTmp = New EntityList
                Dim _Count = RisElemsDwg.Count
                ' Runs to _Count inclusive; the extra pass adds elevation 0.
                For i As Integer = 0 To _Count
                    Dim RisElem = If(i = RisElemsDwg.Count, RisElemsDwg(RisElemsDwg.Count - 1), RisElemsDwg(i))
                    Dim RisElemElevation = If(i = RisElemsDwg.Count, 0, RisElem.Elevation)
                    EntityCol.AddUnique(New ElevationEntity(RisElemElevation, "", "Elevations Stack"))
                Next
            End If
            Dim Obj_Col As New List(Of IElevationEntities)

            Obj_Col.Add(RiserStiffRings)
            Obj_Col.Add(StrucFlanges)
            Obj_Col.Add(FieldWelds)
            Obj_Col.Add(Platforms)
            Obj_Col.Add(NozzleCol)
            Obj_Col.Add(GuySys.GuySets)
            Obj_Col.Add(Floor)
            For Each StuffElev In Obj_Col
                EntityCol.AddUnique(StuffElev.Entities)
            Next

        Catch ex As Exception
            If IsValretroMasterUser Then WPFError.ShowMessage(ex)
        End Try

        Return EntityCol
    End Function
    ''' <summary>
    ''' For each material above zero, a vertical dimension runs from the next material's elevation
    ''' (0 for the last) up to its own, labelled with its spec and offset by the base diameter.
    ''' </summary>
    Public Function Entities_Material() As EntityList
        Dim Entity_Col = New EntityList
        If Not Include Then Return Entity_Col
        Try
            For i = 0 To RisMatls.Count - 1

                Dim ElevBot As Single

                If i <> RisMatls.Count - 1 Then
                    With RisMatls(i + 1)
                        ElevBot = .Elevation
                    End With
                Else
                    ElevBot = 0
                End If
                With RisMatls(i)
                    If .Elevation > 0 Then
                        Dim X1 As Double = Dims.FindOD(0, 0).Feet
                        Dim p1 As New Point3D(-X1 / 2, ElevBot + RefElevs.Elev_Adj(), 0)
                        Dim p2 As New Point3D(-X1 / 2, .Elevation + RefElevs.Elev_Adj(), 0)
                        Dim ptLocation As New Point3D(-Eyeshot3D.LocMatl, (.Elevation + ElevBot) / 2 + RefElevs.Elev_Adj(), 0)
                        Dim DimPlane = Plane.YX
                        DimPlane.Rotate(Math.PI, Vector3D.AxisY)
                        Dim cota As New LinearDim(DimPlane, p1, p2, ptLocation, Eyeshot3D.TextSize)

                        cota.TextOverride = .MatlSpec
                        cota.ArrowheadSize = Eyeshot3D.ArrowSize
                        Entity_Col.Add(cota, "Material")
                    End If
                End With
            Next
        Catch ex As Exception

        End Try
        Return Entity_Col
    End Function
    ''' <summary>
    ''' One dimension per thickness entry from the values FindCurrentAndNext returns; entries with
    ''' Thk_Curr not positive are skipped and errors return what was built.
    ''' </summary>
    Public Function Entities_Thickness() As EntityList
        Dim Entity_Col = New EntityList
        If Not Include Then Return Entity_Col
        Try

            For j = 0 To Dims.ThicknessCol.Count - 1
                Dim Thk_Curr As Double
                Dim Thk_CurrElev As Double
                Dim Thk_Neg As Double
                Dim Thk_NegElev As Double
                Dims.ThicknessCol.FindCurrentAndNext(j, Thk_Curr, Thk_Neg, Thk_CurrElev, Thk_NegElev)
                If Thk_Curr > 0 Then

                    Dim X1 As CommonUnit = Dims.FindOD(0, 0).Feet
                    Dim p1 As New Point3D(-X1 / 4, Thk_CurrElev + RefElevs.Elev_Adj(), 0)
                    Dim p2 As New Point3D(-X1 / 4, Thk_Curr + RefElevs.Elev_Adj(), 0)
                    Dim ptLocation As New Point3D(-Eyeshot3D.LocThk, (Thk_Curr + Thk_CurrElev) / 2 + RefElevs.Elev_Adj(), 0)
                    Dim DimPlane = Plane.YX
                    DimPlane.Rotate(Math.PI, Vector3D.AxisY)
                    Dim cota As New LinearDim(DimPlane, p1, p2, ptLocation, Eyeshot3D.TextSize)
                    cota.TextOverride = $"{Unit.Length.In_mm.SendStrToForm(Thk_Neg, True)}"
                    cota.ArrowheadSize = Eyeshot3D.ArrowSize
                    Entity_Col.Add(cota, "Thickness")
                End If

            Next
        Catch ex As Exception

        End Try
        Return Entity_Col
    End Function

    ''' <summary>
    ''' Directions in degrees from Dir1 to Dir2 by AngleIncrement. Unguyed: 0 only. Symmetrical
    ''' guys: a 60° span starting at the first guy of the first set's deadman, e.g. orientation 10
    ''' and increment 15 give 10, 25, 40, 55, 70. Otherwise a full circle: increment 15 gives 0 to
    ''' 345, 24 directions.
    ''' </summary>
    Public Function DirectionList(ByVal AngleIncrement As Double) As List(Of Double)
        Dim Dir1 As Double
        Dim Dir2 As Double
        If GuySys.NumGuys = 0 Then
            Dir1 = 0
            Dir2 = 0
        ElseIf GuySys.Symmetrical Then

            With GuySys.GuySets(0)
                With GuySys.DMSets(.DM_Num)
                    Dir1 = 0 + .Item(0).Orientation
                    Dir2 = 60 + .Item(0).Orientation
                End With
            End With
        Else
            Dir1 = 0
            Dir2 = CDbl(360 - AngleIncrement)
        End If

        Dim DirList As New List(Of Double)
        For Dir As Double = Dir1 To Dir2 Step AngleIncrement
            DirList.Add(Dir)
        Next
        Return DirList
    End Function
    ''' <summary>
    ''' Runs property setup in order: breach and nozzle geometry, guy pretension, weights, thermal
    ''' expansion, guy thermal, stiffening rings, lifting sections, wind areas, section properties,
    ''' then effective lengths. Output is collected as weights, lifting, wind, section properties
    ''' and thermal expansion.
    ''' </summary>
    Public Function SetupProperties(ByVal TOCLevel As Integer, ByVal CheckOut As ClsCheckOutput_Collection) As ClsOutput_Collection

        BreachCol.Solve_Breach_Geometry()
        NozzleCol.SolveNozzleGeometry()
        WPFProgress.Update($"Weights - {Name}")

        If IsGuyed() Then
            WPFProgress.Update($"Guy Pretension - {Name}")
            GuySys.GuyPT(Dims)
        End If

        Dim OutputInfo_Wt = CalcWeightSummary(TOCLevel, CheckOut)
        ' Thermal expansion is computed before GuyThermal runs but appended to the output last.
        Dim OutputInfoThermalExpand = New ClsOutput_Collection From {RisElems.CalcThermalExpansion(TOCLevel)}

        If IsGuyed() Then
            WPFProgress.Update($"Guy Thermal Expansion - {Name}")
            GuySys.GuyThermal(Dims, RisElems)
        End If

        Dim OutputInfo = New ClsOutput_Collection

        OutputInfo.Add(OutputInfo_Wt)

        WPFProgress.Update($"Stiffening Rings - {Name}")
        RiserStiffRings.Setup(Codes.Code_Stress)

        WPFProgress.Update($"Weight Lifting Sections - {Name}")
        OutputInfo.Add(WeightLiftingSections(TOCLevel))

        WPFProgress.Update($"Wind Area - {Name}")
        OutputInfo.Add(WindAreaSummary(TOCLevel))

        WPFProgress.Update($"Section Properties - {Name}")
        OutputInfo.Add(RisElems.SectionProperties(TOCLevel, Name, True))

        WPFProgress.Update($"Thermal Expansion - {Name}")
        OutputInfo.Add(OutputInfoThermalExpand)

        ' Under the Demo license, a height differing from the demo value returns the output so far
        ' without effective lengths.
        If LicenseLevel = "Demo" AndAlso Not ElevMatch(Demo_Stack_Ht, Ht) Then
            ValretroBox.Show($"This is a demo version of the software and so the height allowed must be {Unit.Elevation.Places3.SendStrToForm(Demo_Stack_Ht, True)}")
            Return OutputInfo.With()
        End If
        WPFProgress.Update($"Riser Effective Lengths - {Name}")
        CalcRisEffLen(False)

        Return OutputInfo.With()
    End Function


    Public ReadOnly Property MasterItems As IEnumerable(Of Object)
        Get
            'In order from top to bottom on Riser window.
            Return {Dims, RisMatls, GuySys, Piping, Platforms, Ladders, GenAttachUni, GenAttachConc, Refractory, Flare, ExtLoads, StiffVerticals, StiffRings, BreachCol, NozzleCol, Strakes, TMDs, TLDs, DampPad, Baseplate, SupportChair, StrucFlanges, FieldWelds, Jackets, Pressures, Floor, Supports}
        End Get
    End Property

    ''' <summary>
    ''' Create the tables of inputs of all the Riser objects
    ''' </summary>
    ''' <param name="TOCLevel"></param>
    ''' <returns></returns>
    Public Function InputEcho(ByVal TOCLevel As Integer) As ClsOutput_Collection
        ' Only items implementing IInputEcho contribute, in MasterItems order.
        Return New ClsOutput_Collection(MasterItems.Type(Of IInputEcho).Select(Function(x) x.InputEcho(TOCLevel)))
    End Function

    ''' <summary>
    ''' Each read builds a new ClsRisFEA from this riser and the given numbering start points,
    ''' translation, configuration, lifting and frequency mode.
    ''' </summary>
    Public ReadOnly Property FEA(ByVal StartJointNumber As Integer, StartMemberNumber As Integer, ByVal CenterLineTranslation As Vector3D, Config As ClsConfig, Lifting As ClsLift, ByVal FreqAnal As Boolean) As Object
        Get
            Return New ClsRisFEA(Me, Config, StartJointNumber, StartMemberNumber, CenterLineTranslation, Lifting, FreqAnal)
        End Get
    End Property
    ''' <summary>
    ''' Filters the model's joints by Name, so each riser needs a distinct name to be separated.
    ''' </summary>
    Public Function Joints(ByVal FEA As ClsRisFEA) As ClsJoint_Collection
        Return FEA.Joints.Filtered(Function(x) x.RiserName = Name)
    End Function

    Public Function Members(ByVal FEA As ClsRisFEA) As ClsMemb_Collection
        Return FEA.Members.Filtered(Function(x) x.RiserName = Name)
    End Function

    ''' <summary>
    ''' DisableValidation guards against re-entry: any Validate call made while this one runs exits
    ''' at once, and the flag is cleared at the end.
    ''' </summary>
    Public Overrides Sub Validate()
        If DisableValidation Then Exit Sub
        DisableValidation = True
        ClearErrorsAll()
        Header = "Riser"
        GetErrors(Dims, NameOf(DimsButtonText), Header, False)
        GetErrors(Supports, NameOf(SupportsButtonText), Header, False)
        GetErrors(GenAttachUni, NameOf(GenAttachUniButtonText), Header, False)
        GetErrors(GenAttachConc, NameOf(GenAttachConcButtonText), Header, False)
        GetErrors(Refractory, NameOf(RefractoryButtonText), Header, False)
        GetErrors(Piping, NameOf(PipingButtonText), Header, False)
        GetErrors(FieldWelds, NameOf(FieldWeldsButtonText), Header, False)
        GetErrors(StrucFlanges, NameOf(StrucFlangesButtonText), Header, False)
        GetErrors(RisMatls, NameOf(RisMatlsButtonText), Header, False)
        GetErrors(StiffRings, NameOf(StiffRingsButtonText), Header, False)
        GetErrors(StiffVerticals, NameOf(StiffVerticalsButtonText), Header, False)
        GetErrors(GuySys, NameOf(GuySysButtonText), Header, False)
        GetErrors(Jackets, NameOf(JacketsButtonText), Header, False)
        GetErrors(Flare, NameOf(FlareButtonText), Header, False)
        GetErrors(ExtLoads, NameOf(ExtLoadsButtonText), Header, False)
        GetErrors(Ladders, NameOf(LaddersButtonText), Header, False)
        GetErrors(BreachCol, NameOf(BreachColButtonText), Header, False)
        GetErrors(NozzleCol, NameOf(NozzleColButtonText), Header, False)
        GetErrors(Baseplate, NameOf(BaseplateButtonText), Header, False)
        GetErrors(Floor, NameOf(FloorButtonText), Header, False)
        GetErrors(Strakes, NameOf(StrakesButtonText), Header, False)
        GetErrors(TMDs, NameOf(TMDsButtonText), Header, False)
        GetErrors(TLDs, NameOf(TLDsButtonText), Header, False)
        GetErrors(DampPad, NameOf(DampPadButtonText), Header, False)
        Include.RaisePropertyChanged()
        RaisePropertyChanged(NameOf(DimsButtonText))
        RaisePropertyChanged(NameOf(SupportsButtonText))
        RaisePropertyChanged(NameOf(GenAttachUniButtonText))
        RaisePropertyChanged(NameOf(GenAttachConcButtonText))
        RaisePropertyChanged(NameOf(RefractoryButtonText))
        RaisePropertyChanged(NameOf(PipingButtonText))
        RaisePropertyChanged(NameOf(FieldWeldsButtonText))
        RaisePropertyChanged(NameOf(StrucFlangesButtonText))

        RaisePropertyChanged(NameOf(RisMatlsButtonText))
        RaisePropertyChanged(NameOf(StiffRingsButtonText))
        RaisePropertyChanged(NameOf(StiffVerticalsButtonText))
        RaisePropertyChanged(NameOf(GuySysButtonText))
        RaisePropertyChanged(NameOf(JacketsButtonText))
        RaisePropertyChanged(NameOf(FlareButtonText))
        RaisePropertyChanged(NameOf(ExtLoadsButtonText))
        RaisePropertyChanged(NameOf(LaddersButtonText))
        RaisePropertyChanged(NameOf(BreachColButtonText))
        RaisePropertyChanged(NameOf(NozzleColButtonText))
        RaisePropertyChanged(NameOf(FloorButtonText))
        RaisePropertyChanged(NameOf(StrakesButtonText))
        RaisePropertyChanged(NameOf(TMDsButtonText))
        RaisePropertyChanged(NameOf(TLDsButtonText))
        RaisePropertyChanged(NameOf(DampPadButtonText))
        RaisePropertyChanged(NameOf(StrakesVisible))

        IEntryHelper.RaisePropertyChangedAll(Me)

        RaiseModelUpdated()

        DisableValidation = False
    End Sub

    ''' <summary>
    ''' Average WindOD over the top third of the analysis segments as given by AvgOD, 0 when
    ''' RisElems is Nothing, wrapped as a D_m parameter in feet or metres.
    ''' </summary>
    Public Function Dm() As Parameter
        Dim _Dm = If(RisElems?.AvgOD("Top Third", "WindOD"), 0)
        Dim Description = "Average Diameter "
        Dim DmParameter = New Parameter(Html.Subscript("D", "m"), Description, _Dm, Unit.Length.Ft_m_3places, "ENGLISH")
        Return DmParameter
    End Function

End Class

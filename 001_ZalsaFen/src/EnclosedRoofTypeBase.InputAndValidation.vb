' Collects, saves and checks the inputs for an enclosed-roof building, then supplies the geometry
' that the wind calculations use. The UIEntries properties group the input entries into UI
' sections. FileIOAllRoofTypes reads and writes the same inputs under a key prefix. Validate wraps
' ValidateAllRoofTypes in a re-entry guard. ValidateAllRoofTypes clears old errors, checks
' heights, plan dimensions, slope or pitch, flat width, elevation, modules, parapet and overhangs,
' raises change notifications, and then refreshes the 3D view, diagram, settings and tab colour.
' The geometry members read the same fields the validator checks: W, L, Eht, RHt, slopes and
' overhangs.
Imports System.Windows
Imports ZalsaDex
Imports ZalsaDex.ValretroFileIO
Imports ZalsaDex.ValretroFunctions
Imports ZalsaDex.PublicUnits.Unit.Length

Partial Public MustInherit Class EnclosedRoofTypeBase
    Inherits RoofTypeBase
    Implements IRoofTypeBase, IUserInput


    ' Build the DimensionsEntities Function
    Public Overridable Function DimensionsEntities(TextSize As Double) As devDept.Eyeshot.EntityList Implements IRoofTypeBase.DimensionsEntities
        ' Passes TextSize straight to the shared helper, so derived roof types get the shared
        ' dimension entities unless they override this.
        Return BuildingHelpers.DimensionsEntities(TextSize)
    End Function

    Public Property CurrentMWFRSRef As ZalsaDex.RefEntry Implements IRoofTypeBase.CurrentMWFRSRef

    'Help Function Properties
    Protected Property HelpText As String
    ''' <summary>
    ''' Constant caption for the help button. The topic-specific text is kept in HelpText and on
    ''' HelpButtonUI's description and tooltip.
    ''' </summary>
    Public ReadOnly Property HelpButton As String
        Get
            Return "Help"
        End Get
    End Property
    Public Property HelpButtonUI As ZalsaDex.UIButton

    ''' <summary>
    ''' The help window title is built from the current HelpText, so it shows whichever topic
    ''' UpdateHelp set last.
    ''' </summary>
    Private Sub HelpButtonClick()
        WPFOutput.ViewHelp($"{HelpText} Help", Help(0, HorizontalAlignment.Center))
    End Sub

    ''' <summary>
    ''' HelpButtonUI is dereferenced with no Nothing check, so the button must be assigned before
    ''' this is called.
    ''' </summary>
    Protected Sub UpdateHelp(newText As String)
        HelpText = newText
        HelpButtonUI.Description = $"Help on {HelpText}"
        HelpButtonUI.ToolTip = $"Click to obtain help on how to enter {HelpText}."
    End Sub

    ''' <summary>
    ''' Each UIEntries property builds a new array on every read, so callers always get the entry
    ''' instances that are current at that moment.
    ''' </summary>
    Protected ReadOnly Property UIEntriesDims As IEnumerable(Of IEntry)
        Get
            Return {W, L, RHtUI, EhtUI}
        End Get
    End Property

    Protected ReadOnly Property UIEntriesParapet As IEnumerable(Of IEntry)
        Get
            Return {ParapetBtnUI, ParapetHt}
        End Get
    End Property

    Protected ReadOnly Property UIEntriesOH As IEnumerable(Of IEntry)
        Get
            Return {OHUI}
        End Get
    End Property

    Protected ReadOnly Property UIEntriesSlope As IEnumerable(Of IEntry)
        Get
            Return {PitchUI, Slope, EHtNegY, PitchNegY, SlopeNegY, EHtPosY, PitchPosY, SlopePosY}
        End Get
    End Property

    Protected ReadOnly Property UIEntriesHtRA As IEnumerable(Of IEntry)
        Get
            Return {Htover, HtmanUI, RAover, RAmanUI, GCPiOverride, GCPiManUI}
        End Get
    End Property

    Protected ReadOnly Property UIEntriesPartialEncl As IEnumerable(Of IEntry)
        Get
            Return {Aog, Vi, RiUI, Zi}
        End Get
    End Property

    Protected ReadOnly Property UIEntriesElevated As IEnumerable(Of IEntry)
        Get
            Return {IsElevatedUI, Helev, ElevatedTypeUI, Nx, Ny, Wx, Wy, Ap, Apxz, Apyz, Asxz, Asyz}
        End Get
    End Property

    ''' <summary>
    ''' Each key is the prefix joined to a fixed name, and the second argument is the default value.
    ''' RE is handled before the Select Case below, so the branch reflects the entry type that was
    ''' just read.
    ''' </summary>
    Protected Sub FileIOAllRoofTypes(prefix As String)
        W.Feet.LineIO(prefix & "BldgWidth", 50)
        L.Feet.LineIO(prefix & "BldgDepth", 100)

        Call LineIO(prefix & "EaveHt", _Eht, 20)
        Call LineIO(prefix & "EntryType", RE, "Pitch")
        Wmodule.Feet.LineIO(prefix & "Wmodule", 20)
        Nmodule.All.LineIO(prefix & "Nmodule", 2)
        Overhangs.FileIO(prefix)
        ' Only the height input that matches RE is saved or loaded. For example, RE = "Ridge"
        ' handles only the RidgeHt key, so Pitch and SlopeValue keep their current values. An RE
        ' matching no case handles none of the three.
        Select Case RE
            Case "Pitch"
                Call LineIO(prefix & "Pitch", Pitch, 1)
            Case "Ridge"
                Call LineIO(prefix & "RidgeHt", RHt, 30)
            Case "Slope"
                Call LineIO(prefix & "Slope", SlopeValue, 30)
        End Select
        F_W.Feet.LineIO(prefix & "Flat_Width", 10)
        Parapet.FileIO(prefix)
        Htover.All.LineIO(prefix & "Override_Ht_Checkbox", False)
        Call LineIO(prefix & "Override_Ht", _Htman, 0)
        RAover.All.LineIO(prefix & "Override_RoofArea_Checkbox", False)
        Call LineIO(prefix & "Override_RoofArea", _RAman, 0)
        GCPiOverride.All.LineIO(prefix & "GCPiOverride", False)
        Call LineIO(prefix & "GCPiMan", _GCPiMan, 0)
        Call LineIO(prefix & "IsElevated", IsElevated, False)
        Helev.Feet.LineIO(prefix & "Helev", 10)
        Call LineIO(prefix & "ElevatedType", _ElevatedType, "Stilts")
        Nx.All.LineIO(prefix & "Nx", 4)
        Ny.All.LineIO(prefix & "Ny", 4)
        Wx.Inches.LineIO(prefix & "Wx", 18)
        Wy.Inches.LineIO(prefix & "Wy", 18)
        ' The area inputs are passed with no default argument, unlike the other entries in this
        ' routine.
        Ap.SquareFeet.LineIO(prefix & "Ap")
        Apxz.SquareFeet.LineIO(prefix & "Apxz")
        Apyz.SquareFeet.LineIO(prefix & "Apyz")
        Asxz.SquareFeet.LineIO(prefix & "Asxz")
        Asyz.SquareFeet.LineIO(prefix & "Asyz")
    End Sub

    Public Overridable ReadOnly Property Least_Hor_Dim As Double Implements IRoofTypeBase.Least_Hor_Dim
        Get
            ' Smaller of the two plan dimensions. For example, W = 50 ft and L = 100 ft gives 50.
            Return Math.Min(W.Feet, L.Feet)
        End Get
    End Property
    ''' <summary>
    ''' DisableValidation is set before the work starts. Any change notification that calls Validate
    ''' again during the run therefore exits at once, and it is cleared afterwards.
    ''' </summary>
    Public Overrides Sub Validate()
        If DisableValidation Then Exit Sub
        DisableValidation = True
        ValidateAllRoofTypes()
        DisableValidation = False
    End Sub

    Private _DisableValidationAllRoofTypes As Boolean
    Protected Property DisableValidationAllRoofTypes As Boolean
        Get
            ' The global switch is ORed in, so turning on global validation suppression blocks
            ' this routine even when the local field is False. The setter changes only the local
            ' field.
            Return ValidationClass.DisableGlobalValidation OrElse _DisableValidationAllRoofTypes
        End Get
        Set(value As Boolean)
            _DisableValidationAllRoofTypes = value
        End Set
    End Property

    Protected Sub ValidateAllRoofTypes()
        If DisableValidationAllRoofTypes Then Exit Sub
        ' Roof checks apply only to Enclosed, Partially Enclosed or Partially Open buildings whose
        ' structure is "Building". In any other case, the building's errors and collection errors
        ' are cleared so stale messages do not linger.
        If ASCE?.Building?.BuildingType.In({"Enclosed", "Partially Enclosed", "Partially Open"}) = False OrElse ASCE?.[Structure]?.Name <> "Building" Then
            ASCE?.Building?.ClearCollectionErrorsAll()
            ASCE?.Building?.ClearErrorsAll()
            Exit Sub
        End If
        ' The guard is taken only after the early exit, and it is released at the very end. The
        ' downstream refresh calls therefore cannot restart this validation.
        DisableValidationAllRoofTypes = True
        ' Errors are cleared first so that each check below reports only the current state.
        ClearErrorsAll()

        ' Adds a beta-feature warning on the custom-units entry when the C&C graphics flag and
        ' custom roof units are both on.
        If Flags.Wind.CCGraphics AndAlso IsCustomRoofUnits.All.Value Then
            IsCustomRoofUnits.RaisePropertyChanged()
            IsCustomRoofUnits.AddWarning("This is a Beta Feature.  If you see any issues please email support@vendor.example so we can address.")
            IsCustomRoofUnits.RaisePropertyChanged()
        End If
        ' Standard roofs check the single eave height. Custom gabled roofs check each side's eave
        ' height instead. Other custom roofs skip this check.
        If EHt_Validation = True Then
            If IsNotCustomRoof() Then
                ValueMeets("Eht", Eht, ">", 0, Ft_m_3places, Header)
                RaisePropertyChanged("Eht")
            ElseIf IsCustomRoof() AndAlso RoofTypeName.In({"Gabled"}) Then
                EHtNegY.Feet.ValueMeets(">", 0)
                EHtPosY.Feet.ValueMeets(">", 0)
                RaisePropertyChanged("EHtNegY")
                RaisePropertyChanged("EHtPosY")
            End If
        End If

        If RHt_Validation Then
            ValueMeets("RHt", RHt, ">", 0, Ft_m_3places, Header)
            RaisePropertyChanged("RHt")
            ' When the ridge is not above the eave, the error goes on RHt, and also on Eht for
            ' non-custom roofs, so the conflict appears on both fields. For example, RHt = 20 and
            ' Eht = 20 flags both.
            If RHt <= Eht Then
                ValueMeets("RHt", RHt, ">", Eht, Ft_m_3places, Header)
                If IsNotCustomRoof() Then
                    ValueMeets("Eht", Eht, "<", RHt, Ft_m_3places, Header)
                    RaisePropertyChanged("Eht")
                End If
            End If
        End If


        If W_Validation Then
            W.Feet.ValueMeets(">", 0)
            W.RaisePropertyChanged
        End If

        ' Depth is checked only when L converts to True.
        If CBool(L) Then
            L.Feet.ValueMeets(">", 0, Header)
        End If

        If Slope_Validation = True Then
            ' When the structure is "Roof Pavers", slope is capped at 7 degrees, either on the
            ' single slope or on each side of a custom roof. Otherwise slope must be strictly
            ' between 0 and 90 degrees.
            If ASCE?.Standard?.[Structure].Name = "Roof Pavers" Then
                If IsNotCustomRoof() Then
                    Slope.Degrees.ValueMeets("<=", 7)
                    RaisePropertyChanged("Slope")
                Else
                    ValueMeets("SlopeNegY", SlopeNegY, "<=", 7, PublicUnits.Unit.Angular.Degrees.Places2, Header, , , , 0.001)
                    ValueMeets("SlopePosY", SlopePosY, "<=", 7, PublicUnits.Unit.Angular.Degrees.Places2, Header, , , , 0.001)
                    RaisePropertyChanged("SlopeNegY")
                    RaisePropertyChanged("SlopePosY")
                End If
            Else
                If IsNotCustomRoof() Then
                    Slope.Degrees.ValueMeets(">", 0)
                    Slope.Degrees.ValueMeets("<", 90, , False)
                    Slope.RaisePropertyChanged()


                    ' Pitch is checked along with Slope, with its own positive lower bound and
                    ' upper bound, so whichever form the user enters is bounded.
                    ValueMeets("Pitch", Pitch, ">", 0, PublicUnits.Unit.None.Places4, Header, , , , 0.001)
                    ValueMeets("Pitch", Pitch, "<", 68755, PublicUnits.Unit.None.Places4, Header, , False, , 0.001)
                    RaisePropertyChanged("Pitch")

                Else

                    ' Custom roofs bound the slope and pitch of the -Y and +Y sides separately.
                    SlopeNegY.Degrees.ValueMeets(">", 0)
                    SlopeNegY.Degrees.ValueMeets("<", 90, , False)
                    PitchNegY.Pitch.ValueMeets(">", 0)
                    PitchNegY.Pitch.ValueMeets("<", 68755, , False, , 0.0015)

                    SlopePosY.Degrees.ValueMeets(">", 0)
                    SlopePosY.Degrees.ValueMeets("<", 90, , False)
                    PitchPosY.Pitch.ValueMeets(">", 0)
                    PitchPosY.Pitch.ValueMeets("<", 68755, , False)

                    RaisePropertyChanged("SlopeNegY")
                    RaisePropertyChanged("SlopePosY")
                    RaisePropertyChanged("PitchNegY")
                    RaisePropertyChanged("PitchPosY")
                End If
            End If
        End If

        If F_W_Validate = True Then
            ' The flat width must be smaller than the building width. For example, W = 50 and F_W
            ' = 50 puts an error on both entries. Only when F_W is below W is its positivity
            ' checked.
            If F_W.Feet >= W.Feet Then
                F_W.AddError($"F_W ({F_W.DisplayUnit}) must be < {W} ({W.DisplayUnit})")
                W.AddError($"{W} ({W.DisplayUnit}) must be > F_W ({F_W.DisplayUnit})")


            ElseIf F_W.Feet <= 0 Then
                F_W.Feet.ValueMeets(">", 0)
            End If
            Call RaisePropertyChanged("W")
        End If
        ' Frame-specific validation runs before the slope limit check on frames below.
        TransversFramesValidate()

        ' Transverse frames are limited to slopes of 45 degrees or less. For example, SlopeValue =
        ' 50 with frames on adds an error.
        If Transverse_Frames And SlopeValue > 45 Then
            Transverse_Frames.AddError("Transverse Frames are only valid for slopes up to 45 Degrees")
            Transverse_Frames.RaisePropertyChanged()
        End If
        If IsElevated Then
            Helev.Feet.ValueMeets(">", 0, Header)
            ' The aspect ratio takes whichever direction is larger. For example, L = 100 and W =
            ' 20 gives Max(5, 0.2) = 5, which passes. L = 120 gives 6, which is flagged with the
            ' message below.
            Dim L_W_Ratio = Math.Max(L.Feet / W.Feet, W.Feet / L.Feet)

            ValueMeets("IsElevated", L_W_Ratio, "<=", 5, PublicUnits.Unit.None.Places3, Header, $"The Max(L/W, W/L) ratio should be <= 5 in order to use {Ref.Ch27.Pt1.ElevatedRef}; however ,the commentary indicates to use Engineering Judgement. The application will treat as if any ratios > 5 are 5.", True, True)


            ' Stilts need at least 2 supports in each direction and positive support widths.
            ' Manual input needs positive projected areas. Other elevated types get no checks
            ' here.
            Select Case ElevatedType      ' Select Case type of Elevated Structure
                Case "Stilts" ' Support via Stilts *******************************************************************
                    Nx.All.ValueMeets(">=", 2, Header)
                    Ny.All.ValueMeets(">=", 2, Header)
                    Wx.Inches.ValueMeets(">", 0, Header)
                    Wy.Inches.ValueMeets(">", 0, Header)
                    Call RaisePropertyChanged("Nx")
                    Call RaisePropertyChanged("Ny")
                    Call RaisePropertyChanged("Wx")
                    Call RaisePropertyChanged("Wy")

                Case "Manual"  ' Direct Input of Ap, Apxz, and Apyz **************************************************
                    Ap.SquareFeet.ValueMeets(">", 0, Header)
                    Apxz.SquareFeet.ValueMeets(">", 0, Header)
                    Apyz.SquareFeet.ValueMeets(">", 0, Header)
                    Call RaisePropertyChanged("Ap")
                    Call RaisePropertyChanged("Apxz")
                    Call RaisePropertyChanged("Apyz")
            End Select

        End If

        If IsMulti = True Then
            ' Multi-module buildings must have between 2 and 20 modules.
            Nmodule.All.ValueMeets(">=", 2)
            Nmodule.All.ValueMeets("<=", 20, , , True)
            Nmodule.RaisePropertyChanged()
        End If

        ' Parapet Section *****************************************************************************************

        If Parapet.IsParapet = True Then
            ParapetHt.Feet.ValueMeets(">", 0)
            ' The parapet must reach at least the roof rise. For example, RHt = 30 and Eht = 20
            ' requires ParapetHt ≥ 10.
            ParapetHt.Feet.ValueMeets(">=", RHt - Eht, , False, True)
        End If

        ' End Parapet Section *****************************************************************************************

        If ASCE IsNot Nothing Then
            ' The Zi check runs only when the active building is Partially Enclosed.
            If ASCE?.Standard?.ActiveBuilding?.BuildingType.In({"Partially Enclosed"}) Then
                Zi.Inches.ValueMeets(">", 0, "This should be above 0, if 0 is used then the calculations will be based upon the mean roof height of the building (h)", , True)
                Zi.RaisePropertyChanged()
            End If
        End If

        ' A negative overhang edge height on either the -Y or +Y side means the sloped overhang
        ' drops below the base, so an error is reported under "OH".
        If OverhangHtEdgeNegY() < 0 OrElse OverhangHtEdgePosY() < 0 Then

            AddError("OH", $"The Overhang Height exceeds the Eave Height. Consider adjusting the slope, eave height, or Overhang Width to fix this issue.", Header)
        End If
        ' Errors held by the Overhangs object are gathered under the same "OH" key, so the UI
        ' shows them in one place.
        GetErrors(Overhangs, "OH", Header, True)


        ' Notifications are raised for every input whatever branch ran above, so bindings pick up
        ' both new and cleared errors.
        RidgeOffset.RaisePropertyChanged()

        SlopePosY.RaisePropertyChanged()
        PitchPosY.RaisePropertyChanged()
        SlopeNegY.RaisePropertyChanged()
        PitchNegY.RaisePropertyChanged()
        EHtNegY.RaisePropertyChanged()
        EHtPosY.RaisePropertyChanged()

        Transverse_Frames.RaisePropertyChanged()
        Num_Frames.RaisePropertyChanged()
        Solidity_Ratio.RaisePropertyChanged()
        Transverse_Frames.RaisePropertyChanged()
        Aog.RaisePropertyChanged()
        RaisePropertyChanged("Ri")
        RaisePropertyChanged("RiUI")
        Zi.RaisePropertyChanged()
        Vi.RaisePropertyChanged()

        RaisePropertyChanged("RHt")
        RaisePropertyChanged("Eht")
        RaisePropertyChanged("EhtUI")
        RaisePropertyChanged("Slope")
        RaisePropertyChanged("Helev")
        IsElevatedUI.RaisePropertyChanged()
        RaisePropertyChanged("ElevatedTypeUI")
        RaisePropertyChanged("Nx")
        RaisePropertyChanged("Ny")
        RaisePropertyChanged("Wx")
        RaisePropertyChanged("Wy")

        RaisePropertyChanged("ParapetBtn")
        ParapetHt.RaisePropertyChanged()
        Htover.RaisePropertyChanged()
        RaisePropertyChanged("HtmanUI")
        RaisePropertyChanged("Htman")
        RAover.RaisePropertyChanged()
        RaisePropertyChanged("RAmanUI")
        RaisePropertyChanged("RAman")
        GCPiOverride.RaisePropertyChanged()
        RaisePropertyChanged("GCPiManUI")
        RaisePropertyChanged("GCPiMan")
        RaisePropertyChanged("OH")
        ' The downstream refreshes run while the guard is still set: slope sync, 3D redraw, C&C
        ' diagram, settings criteria, C&C settings and tab colour.
        SlopeUpdate(True, True)
        EyeShotWind1.UpdateEyeshot()
        MainMenuGlobal.MainWindowCCDiagramUpdate()
        ASCE?.Settings.ValidateCriteria()
        ASCE?.CCSettings.Validate()
        MainMenuGlobal.MainWindowMaster?.UpdateTabColor()
        DisableValidationAllRoofTypes = False
    End Sub

    Public Overridable Function HtWall(WindDirection As String) As Double Implements IRoofTypeBase.HtWall
        ' The wall height is the eave height for every wind direction.
        Return Eht
    End Function

    Public Overridable Function Dist_Windward_Edge_To_Centroid(WindDirection As String, Panel As ClsPanel) As Double Implements IRoofTypeBase.Dist_Windward_Edge_To_Centroid
        ' The distance is half the building dimension parallel to wind plus the overhang on the
        ' windward side. For example, "Normal to Ridge" with W = 50 and a NegY overhang of 2 gives
        ' 25 + 2 = 27. An unrecognised direction returns 0.
        Select Case WindDirection
            Case "Parallel to Ridge", "Wind Dir +X"
                Return L_WidthParToWind(WindDirection) / 2 + Overhangs.NegX.Width
            Case "Parallel to Ridge -X", "Wind Dir -X"
                Return L_WidthParToWind(WindDirection) / 2 + Overhangs.PosX.Width
            Case "Normal to Ridge", "Wind Dir +Y"
                Return L_WidthParToWind(WindDirection) / 2 + Overhangs.NegY.Width
            Case "Normal to Eave", "Wind Dir -Y"
                Return L_WidthParToWind(WindDirection) / 2 + Overhangs.PosY.Width
            Case Else
                Return 0
        End Select
    End Function


    Public Overridable Function Cp_Roof_ParRidge(WindDirection As String, determineRoofCpParRidge As EnclosedRoofDelegate.DelegateDetermineRoofCpParRidge, determineRoofCpNormRidge As EnclosedRoofDelegate.DelegateDetermineRoofCpNormRidge, determineWallCpWindward As EnclosedRoofDelegate.DelegateDetermineWallCpWindward, Optional IsFloor As Boolean = False) As ClsCp_Roof_Collection Implements IRoofTypeBase.Cp_Roof_ParRidge
        ' The direction string becomes a wind vector, and the panels compute the roof Cp values
        ' from it using the supplied delegates.
        Dim windVec = WindVector(WindDirection)
        Return Panels().Cp_Roof(windVec, determineRoofCpNormRidge, determineRoofCpParRidge, determineWallCpWindward)
    End Function

    Public Overridable Function Cp_Roof_NormRidge(WindDirection As String, determineRoofCpNormRidge As EnclosedRoofDelegate.DelegateDetermineRoofCpNormRidge, determineRoofCpParRidge As EnclosedRoofDelegate.DelegateDetermineRoofCpParRidge, determineWallCpWindward As EnclosedRoofDelegate.DelegateDetermineWallCpWindward) As ClsCp_Roof_Collection Implements IRoofTypeBase.Cp_Roof_NormRidge

        ' Uses the same computation as Cp_Roof_ParRidge, so the same direction and delegates give
        ' the same collection from either method.
        Dim windVec = WindVector(WindDirection)
        Return Panels().Cp_Roof(windVec, determineRoofCpNormRidge, determineRoofCpParRidge, determineWallCpWindward)


    End Function


#Region "MWFRS Ch27.3 Pts 1-3 Classes"


    Protected Function Building() As ClsBuilding
        ' Returns Nothing when ASCE or its Standard is Nothing, because of the null-conditional
        ' chain.
        Return MainMenuGlobal.ASCE?.Standard?.ActiveBuilding
    End Function

    Protected Function WallElevations(WallHt As Double) As IEnumerable(Of Double)
        ' Picks the global elevations from 0 up to the wall height plus Helev, plus the parapet
        ' height when there is a parapet. For example, WallHt 20, Helev 10 and a parapet of 3 give
        ' the range 0 to 33.
        Return List_InRange(MainMenuGlobal.ASCE.Elev_List, 0, If(IsParapet, Parapet.Parapet_Ht + WallHt + Helev.Feet, WallHt + Helev.Feet))

    End Function


    Public Overridable Sub CreateMWFRSCh27Pt1Col() Implements IRoofTypeBase.CreateMWFRSCh27Pt1Col


        ' The collection is cleared first so repeated calls do not add duplicate entries.
        With ASCE.Standard.MWFRSCh27Pt1Col
            .ClearItems()
            If IsNotCustomRoof() = True Then
                ' Standard roofs get two entries. Normal to ridge passes L then W and uses wall
                ' elevations up to the eave. Parallel to ridge passes W then L and uses elevations
                ' up to the ridge.
                .Add("MWFRS Wind Normal to Ridge", SlopeValue, L.Feet, W.Feet, Ht, RoofArea.SquareFeet, "Normal to Ridge", Building, WallElevations(Eht))
                .Add("MWFRS Wind Parallel to Ridge", SlopeValue, W.Feet, L.Feet, Ht, RoofArea.SquareFeet, "Parallel to Ridge", Building, WallElevations(RHt))
            Else
                ' Custom roofs get four entries. The ±Y directions use each side's slope and eave
                ' height. The ±X directions use SlopeValue and the ridge height.
                .Add("MWFRS Wind +Y Direction", SlopeNegY.Degrees, L.Feet, W.Feet, Ht, RoofArea.SquareFeet, "Wind Dir +Y", Building, WallElevations(EHtNegY))
                .Add("MWFRS Wind -Y Direction", SlopePosY.Degrees, L.Feet, W.Feet, Ht, RoofArea.SquareFeet, "Wind Dir -Y", Building, WallElevations(EHtPosY))
                .Add("MWFRS Wind +X Direction", SlopeValue, W.Feet, L.Feet, Ht, RoofArea.SquareFeet, "Wind Dir +X", Building, WallElevations(RHt))
                .Add("MWFRS Wind -X Direction", SlopeValue, W.Feet, L.Feet, Ht, RoofArea.SquareFeet, "Wind Dir -X", Building, WallElevations(RHt))

            End If

        End With
    End Sub

    ''' <summary>
    ''' Returns the appropriate width of side of building that is parallel to Wind
    ''' </summary>
    ''' <param name="Wind_Direction"></param>
    ''' <returns></returns>
    Public Overridable Function L_WidthParToWind(Wind_Direction As String) As Parameter Implements IRoofTypeBase.L_WidthParToWind
        ' Only these direction names give W. Every other string, including unknown ones,
        ' gives L.
        Dim Value = If(Wind_Direction.In({"Normal to Ridge", "Normal to Eave", "Transverse", "Wind Dir +Y", "Wind Dir -Y"}), W.Feet.Value, L.Feet.Value)
        ' For example, "Wind Dir +Y" gives W, while "Parallel to Ridge" gives L. The result is
        ' returned as a new Parameter named "L" in feet with three decimal places.
        Return New Parameter(Value, "L", "Building Dimension Parallel to Wind", Ft_m_3places)

    End Function


#End Region


End Class

' Validates a lug's user inputs and builds its cached list of stress checks. Validate first clears
' every stored error, then runs ordered checks on radius, hole, widths, thickness, stiffeners,
' welds, bolts and local stress, each of which tests a value against a bound and attaches a
' message to the entry. It then notifies the parent and, if an analysis panel exists, rebuilds
' that panel's tooltip from the collected errors. StressChecks builds one collection per check
' type, each holding one item per load, and keeps the list until StressChecksReset clears it. The
' AddCheck helpers append optional collections to a list the caller passes in.
Imports ZalsaDex
Imports ZalsaDex.Units
Imports ZalsaDex.ValretroFunctions
Imports ZalsaDex.IEntryHelper

Partial Public MustInherit Class LugBase
    Inherits WPFNotificationsBase

    ''' <summary>
    ''' Both error sets are cleared first, so each call shows only the results of this run. Header
    ''' must be set before any GetErrors call, because child errors are filed under it. The tooltip
    ''' at the end reads PropertyCustomErrors only after every check has run.
    ''' </summary>
    Public Overrides Sub Validate() Implements IUserInput.Validate, ILugBase.Validate
        ClearErrorsAll()
        ClearCollectionErrorsAll()

        Header = "Lug"

        If IsCheek Then
            ' Parent is set to this lug before the cheek plate's errors are gathered under
            ' CheekPlateButtonText.
            CheekPlate.Parent = Me
            GetErrors(CheekPlate, "CheekPlateButtonText", Header, True)
            RaisePropertyChanged("CheekPlateButtonText")
        End If

        GetErrors(Stiffeners, "StiffenersDesc", Header, True)
        RaisePropertyChanged("StiffenersDesc")

        'Radius:
        If (Not CheekPlate Is Nothing) AndAlso CheekPlate.IsCheek.Value Then Radius.Inches.ValueMeets(">=", (CheekPlate.Dc.Inches / 2) + CheekPlate.Twc.Inches, CheekPlate.ErrorDcR)

        ' The hole must sit inside the lug radius. For example, Dh = 2 in gives Radius > 1 in. The
        ' line above adds a cheek bound: Dc = 3 and Twc = 0.25 give Radius >= 1.75.
        Radius.Inches.ValueMeets(">", Dh.Inches / 2, ErrorDhR)

        'Shackle:
        If Contains(UIEntries, "W1") Then Radius.Inches.ValueMeets("<=", W1.Inches.Value / 2 - W2.Inches.Value, ErrorRW1W2)
        ' Applies only to an auto-selected shackle whose RWLL has a value. The radius may not
        ' exceed the shackle's inside depth less Rmin. For example, depth 5 in and Rmin 1 in give
        ' Radius <= 4 in.
        If Not Shackle Is Nothing AndAlso (Not Shackle.Manual) AndAlso Shackle.RWLL.HasValue Then
            Radius.Inches.ValueMeets("<=", Shackle.ShackleSelected.InsideDepth - Shackle.Rmin.Inches,
                                   $"The shackle doesn't maintain the minimum clearance (Rmin = {Shackle.Rmin.Inches.Value.ToString_Len}) that is specified between the lug radius and the shackle.  This can be solved by either decreasing the radius of the lug, increasing the size of shackle or decreasing the Rmin specified.  Please note that the Rmin is the space that is typically allowed for the lifting rope or sling, and so reducing the Rmin should take this into account.")
        End If
        'W1 >= 2 * (Radius + W2)
        If Contains(UIEntries, "W1") Then
            ' This is the same W1/R/W2 relation as the radius check above, written as a bound on
            ' W1. For example, R = 2 and W2 = 0.5 give W1 >= 5.
            W1.Inches.ValueMeets(">=", 2 * (Radius.Inches.Value + W2.Inches.Value), ErrorRW1W2, True)
        End If
        If Contains(UIEntries, "W2") Then
            ' Val is the room left between the radius and half of W1, so |W2| <= Val in either
            ' direction. For example, W1 = 6 and R = 2 give Val = 1, so W2 must lie in [-1, 1]. A
            ' W2 of exactly zero is never checked.
            Dim Val As Double = W1.Inches.Value / 2 - Radius.Inches.Value
            If W2.Inches.Value > 0 Then
                W2.Inches.ValueMeets("<=", Val, ErrorRW1W2, True)
            ElseIf W2.Inches.Value < 0 Then
                W2.Inches.ValueMeets(">=", -Val, ErrorRW1W2, True)
            End If
        End If

        'Dh for shackle:
        If HasShackle Then
            ' With a shackle, the hole must be narrower than the full lug diameter, 2·Radius.
            Dh.Inches.ValueMeets("<", Radius.Inches.Value * 2, ErrorDhR, True)
            If CheekPlate.IsCheek Then Dh.Inches.ValueMeets("<", Dc, CheekPlate.ErrorDh)

            'Need range for Dh:
            If Not Shackle Is Nothing AndAlso (Not Shackle.Manual) Then
                If Loads.HasItems Then
                    ' The hole must give the pin a clearance between Dmin and Dmax. This is
                    ' checked only for an auto-selected shackle and only when loads exist.
                    Dh.Inches.ValueMeets(">=", Shackle.DpinValue + Shackle.Dmin.Inches, Shackle.ErrorDmin)
                    Dh.Inches.ValueMeets("<=", Shackle.DpinValue + Shackle.Dmax.Inches, Shackle.ErrorDmax)
                End If
            End If

        End If

        'Thickness must be greater then zero:
        T.Inches.ValueMeets(">", 0, "Lug thickness can't be zero.", True)

        'Jaw Width of the Shackle:
        If Not Shackle?.Manual Then
            ' Shackle?.Manual yields Nothing when Shackle is Nothing, and an If on Nothing is
            ' False. So this block runs only when a shackle exists and is not manual.
            If HasShackle Then
                If Loads.HasItems Then
                    ' Two cheek thicknesses are taken out of the jaw width. For example, JawWidth
                    ' 2, Tc 0.25 and Jmin 0.125 give T <= 1.375. When there is no cheek plate, Tc_
                    ' is 0.
                    Dim Tc_ As Double = If(IsCheek, TcValue, 0)
                    T.Inches.ValueMeets("<=", Shackle.JawWidth.Inches - (2 * Tc_) - Shackle.Jmin.Inches, Shackle.ErrorJmin)
                    T.Inches.ValueMeets(">=", Shackle.JawWidth.Inches - (2 * Tc_) - Shackle.Jmax.Inches, Shackle.ErrorJmax)
                End If
            End If
        End If

        'Stiffener:
        If IsStiff Then
            ' Only the "Partial Stiffeners" type limits T, and it must stay below the stiffener
            ' width Ws.
            If Stiffeners.StiffType = "Partial Stiffeners" Then T.Inches.ValueMeets("<", Stiffeners.Ws.Inches.Value, Stiffeners.ErrorWs)
        End If


        'Attachment:
        If AttachmentType = "Cylinder" Then Validate_Cylinder()

        If IsWelded Then
            ' Weld size is checked only while the Twa entry is visible.
            If Twa.IsVisible Then Twa.Inches.ValueMeets(">", 0, "Weld size must be > 0", True)
        End If


        ' A bolt within half a hole diameter of the edge is an error, and one below EDMin is only
        ' a warning. For example, Dbh = 0.8125 in makes any edge distance <= 0.406 in an error.
        If IsBolted Then
            'Edge Distance Warnings in the row column section is very consistent so is shared here
            If BoltEdgeDistCol.Inches <= Dbh.Inches / 2 Then
                Scol.AddError("Bolts are at or beyond the edge of the part.")
            ElseIf BoltEdgeDistCol.Inches < EDMin.Inches Then 'force to compare the length
                Dim Msg_EDmin As String = $"The current column edged distance is {BoltEdgeDistCol.DisplayValueFormatted} which is less than the minimum edge distance of {EDMin.DisplayValueFormatted} (Ref AISC). This can be resolved by reducing {Scol} or increasing {W1}"
                Scol.AddWarning(Msg_EDmin)
            End If
            If BoltEdgeDistRow.Inches <= Dbh.Inches / 2 Then
                Srow.AddError("Bolts are at or beyond the edge of the part.")
            ElseIf BoltEdgeDistRow.Inches < EDMin Then 'force to compare the length
                Dim Msg_EDmin As String = $"The current row edge distance is {BoltEdgeDistRow.DisplayValueFormatted} which is less than the minimum edge distance of {EDMin.DisplayValueFormatted} (Ref AISC). This can be resolved by reducing {Srow} or increasing {L1}+{L2}"
                Srow.AddWarning(Msg_EDmin)
            End If

            ' Spacing must at least exceed the hole diameter. No message is given for this check.
            Srow.Inches.ValueMeets(">", Dbh.Inches, , False)
            Scol.Inches.ValueMeets(">", Dbh.Inches, , False)


            Dim Msg_MinClearSpacing As String, Msg_MinClearBoltHole As String
            Msg_MinClearSpacing = $"AISC J3.4 requires a minimum of 2.667•{Db} spacing and 3•{Db} is preferred"
            ' The minimum spacing scales with the bolt diameter. For example, Db = 0.75 in
            ' requires spacing > 2.0 in.
            Srow.Inches.ValueMeets(">", 2.667 * Db.Inches, Msg_MinClearSpacing, False, True)
            Scol.Inches.ValueMeets(">", 2.667 * Db.Inches, Msg_MinClearSpacing, False, True)

            Msg_MinClearBoltHole = $"AISC J3.4 requires clear distance between the holes of {Db}"
            ' Spacing must leave one bolt diameter of clear material between holes. For example,
            ' Db = 0.75 and Dbh = 0.8125 require spacing >= 1.5625 in.
            Srow.Inches.ValueMeets(">=", (Db.Inches + Dbh.Inches), Msg_MinClearBoltHole, False, True)
            Scol.Inches.ValueMeets(">=", (Db.Inches + Dbh.Inches), Msg_MinClearBoltHole, False, True)

            'Hole
            If IsSlip Then
                ' The slip-critical choice always adds this warning and allows up to the
                ' oversized-hole limit. Any other choice is held to the standard-hole limit.
                IsSlip.AddWarning("Please refer to the calculation output for the special requirements that must be met " &
                            "in order to use the slip critical option. These same requirements can be seen by hovering mouse over " &
                            "this cell to see the help for this selection.")
                Dbh.Inches.ValueMeets("<=", Bolt.OversizedHoleAISC, "The hole size exceeds the AISC criteria for an oversized hole", True, True)
            Else
                Dbh.Inches.ValueMeets("<=", Bolt.StandardHoleAISC, "Per AISC J3.3 the hole must meet the standard hole limitations " &
                                  "in connections that are not slip-critical.", True, True)
            End If

            'Minimum number of bolts is 2: ASME BTH-1 Sec 3 3-3.2 Strength Calculation 		
            If Nrow.Value.IsEqual(1, 0.01) AndAlso Ncol.Value.IsEqual(1, 0.01) Then
                ' Nrow and Ncol both equal to 1, within 0.01, means a single bolt. Both entries
                ' get a warning, but analysis stays allowed.
                Dim Msg_MinBolts As String = "Per ASME BTH-1 Sec 3-3.2 a minimum of 2 bolts are required for a bolted connection. The calculations will still be performed but the user " &
                                     "should proceed with caution since a one bolt lifting lug is not considered to be a safe design approach."
                Nrow.AddWarning(Msg_MinBolts)
                Ncol.AddWarning(Msg_MinBolts)
            End If

        End If

        'Local Stress:
        If IsLocalStressVisible And AllowLocalStressOverride Then
            ' This block applies only when local stress is shown and the override is on. The user
            ' value must then lie in (0, 144000] psi.
            AllowLocalStressOverride.AddWarning("It is recommended that this option only be used by Experts since it can increase the risk of a structural failure if used incorrectly.")
            AllowLocalStressUser.PSI.ValueMeets(">", 0, "The user defined local stress must be greater than zero.", True)
            AllowLocalStressUser.PSI.ValueMeets("<=", 144000, "The user defined local stress must be greater than zero.", False, True)
        End If

        ' Without a parent callback, validation is re-enabled and the sub returns early. This
        ' skips the tooltip and the property-change broadcasts below.
        If ParentRaiseModelUpdated Is Nothing Then
            DisableValidation = False
            Exit Sub
        Else
            ParentRaiseModelUpdated()
        End If

        If Not FileMgmt.LugPanelAnalysis Is Nothing Then
            Dim Errors As String = ""
            ' VeryHigh severity entries go in the error list and every other severity in the
            ' warning list. Each entry is prefixed by a new line and " - ".
            For Each pair In PropertyCustomErrors
                For Each CustomError In pair.Value
                    If CustomError.Severity = Severity.VeryHigh Then Errors &= vbNewLine & " - " & CustomError.ValidationMessage
                Next
            Next

            If Not IsBlank(Errors) Then Errors = "Fix Errors before Analyzing Lug:" & Errors

            Dim Warnings As String = ""
            For Each pair In PropertyCustomErrors
                For Each CustomError In pair.Value
                    If CustomError.Severity <> Severity.VeryHigh Then Warnings &= vbNewLine & " - " & CustomError.ValidationMessage
                Next
            Next
            If Not IsBlank(Warnings) Then Warnings = "Review Warnings before Analyzing Lug:" & Warnings
            ' A blank line separates the two lists only when both have text.
            Dim Space As String = If(Not IsBlank(Errors) AndAlso Not IsBlank(Warnings), vbNewLine & vbNewLine, "")
            ' The lists appear only when HasErrors is True. With warnings alone, the tooltip still
            ' reads "Analyze Lug.".
            FileMgmt.LugPanelAnalysis.AnalyzeLugToolTip = If(HasErrors = True, Errors & Space & Warnings, "Analyze Lug.")
            FileMgmt.LugPanelAnalysis?.AnalyzeLugBaseEnabled(SaveEnabled)
        End If

        RaisePropertyChanged("Hl")
        RaisePropertyChanged("Shackle")

        ' Hl and Shackle are raised by name, then every entry on this object is refreshed.
        IEntryHelper.RaisePropertyChangedAll(Me)
    End Sub
#Region "Validate_Pieces"
    ''' <summary>
    ''' L1 and L2 are checked only when their labels, HTML subscript tags included, appear in
    ''' UIEntries. L1 plus L2 must reach Dc/2 + Twc. For example, Dc = 4, Twc = 0.25 and L2 = 1 give
    ''' L1 &gt;= 1.25.
    ''' </summary>
    Public Sub Validate_Lug_PltPer()
        'L:
        If Contains(UIEntries, "L<sub>1</sub>") Then 'L1 is only involved if a stiffener ring is added
            If IsStiff Then
                ' A stiffening ring needs a positive L1. Values under 1 in only draw a warning.
                L1.Inches.ValueMeets(">", 0, "A stiffening ring has been specified and so L1 must be greater than 0.", True)
                L1.Inches.ValueMeets(">=", 1, "The stiffener depth would typically be at least 1 inch [25 mm]", False, True)
            End If

            If Not CheekPlate Is Nothing Then L1.Inches.ValueMeets(">=", Dc / 2 + CheekPlate.Twc - L2.Inches.Value, CheekPlate.ErrorDcL1L2, False)
        End If
        If Contains(UIEntries, "L<sub>2</sub>") Then
            L2.Inches.ValueMeets(">=", Dc / 2 + CheekPlate.Twc.Inches - L1.Inches, CheekPlate.ErrorDcL1L2, True)
            ' L2 must also be at least zero.
            L2.Inches.ValueMeets(">=", 0, , True, False, -1)
            If Not CheekPlate Is Nothing Then L2.Inches.ValueMeets(">=", Dc / 2 + CheekPlate.Twc.Inches - L1.Inches, CheekPlate.ErrorDcL1L2, False)
        End If


        'Repad:  

        If Contains(UIEntries, "Repad") AndAlso IsRepad Then
            ' Repad is in the entries and selected, so the cylinder attachment is linked to this
            ' lug.
            AttachCylinder.Parent = Me
        End If

    End Sub

    ''' <summary>
    ''' L1 must extend past Hl - L2 so that some lug is left to weld. For example, Hl = 3 and L2 = 1
    ''' give L1 &gt; 2. L2 must lie in (0, Hl].
    ''' </summary>
    Public Sub Validate_Lug_PltPar()

        If Not CheekPlate Is Nothing Then L1.Inches.ValueMeets(">=", Dc / 2 + CheekPlate.Twc - L2.Inches.Value, CheekPlate.ErrorDcL1L2, False)


        L1.Inches.ValueMeets(">", Hl.Inches.Value - L2.Inches.Value, $"L1 ({L1.DisplayUnit}) must be > Hl-L2 ({(Hl.Inches.Value - L2.Inches.Value).ToString_Len}) so that there is lug to weld to the attachment.", False)

        Dim L2ErrorMsg As String = $"L2 ({L2.Inches.Value.ToString_Len}) can not be > Hl ({Hl.DisplayValueFormatted}) because that will put the sloped section (if applicable) of lug in the welding area, and this software can't handle that situation."
        L2.Inches.ValueMeets(">", 0, , False)
        L2.Inches.ValueMeets("<=", Hl.Inches, L2ErrorMsg, False)

        ' Hl must clear the shackle boss by 1/16 in. For example, BossSize = 2 in gives Hl >
        ' 1.0625 in.
        Dim BossRadius As Double = ShackleSelected.BossSize / 2
        Hl.Inches.ValueMeets(">", BossRadius + 0.0625, $"The Hl ({Hl.DisplayValueFormatted}) is not big enough to give adequate clearance (0.0625 in [1.6 mm] between the Shackle Boss Radius ({BossRadius.ToString_Len}) and the attachment.", True)

        ' This repeats the L2 <= Hl rule as a bound on Hl, so both entries show the message.
        Hl.Inches.ValueMeets(">=", L2.Inches.Value, L2ErrorMsg, False) 'should be displayed as non configurable since this will throw an error for the analysis. 

        'Note - we don't need a hole through the lug as the screening criteria addresses this and the first loop shows minimum section modulus based on hole through lug.  In addition, no one is going to choose a T so small that it can't take a bolt load.
        If Not CheekPlate Is Nothing And Loads.HasItems Then Hl.Inches.ValueMeets(">=", Dc / 2 + CheekPlate.Twc.Inches, CheekPlate.ErrorDcHl, False) : GetErrors(CheekPlate, "CheekPlate", Header, True)

        ' A weld larger than T is only warned about, never refused.
        If Twa.IsVisible Then Twa.Inches.ValueMeets("<=", T.Inches, "Typically a weld would not be greater than the lug thickness (T)", False, True)

    End Sub 'Validate_Lug_PltPar
#End Region

    ''' <summary>
    ''' This returns the stored _LengthAlongCylAxis. Derived classes may override it.
    ''' </summary>
    Public Overridable ReadOnly Property LengthAlongCylAxis As Double
        Get
            Return _LengthAlongCylAxis
        End Get
    End Property

    ''' <summary>
    ''' This returns the stored _WidthAcrossCylAxis. Derived classes may override it.
    ''' </summary>
    Public Overridable ReadOnly Property WidthAcrossCylAxis As Double
        Get
            Return _WidthAcrossCylAxis
        End Get
    End Property

    ''' <summary>
    ''' The description change is raised before the cylinder's errors are gathered under it.
    ''' </summary>
    Public Sub Validate_Cylinder()
        RaisePropertyChanged("AttachCylinderDesc")
        GetErrors(AttachCylinder, "AttachCylinderDesc", Header, True)
    End Sub

    ''' <summary>
    ''' This is the effective length 1.56·√(Dcyl/2·Tcyl). For example, Dcyl = 20 and Tcyl = 0.5 give
    ''' 1.56·√5 ≈ 3.49 in.
    ''' </summary>
    Protected Function Le() As Length
        Le = New Length(Me, Html.Subscript("L", "e"), $"1.56•(({Dcyl}/2)•{Tcyl}){Html.Superscript("", "0.5")}", parameter:="Le") With {
            .SetDefaultValue = Length.From.Inches(1.56 * ((Dcyl.Inches / 2) * Tcyl.Inches) ^ 0.5)
        }
    End Function

    Public Sub SetDisableValidation(value As Boolean) Implements ILugBase.SetDisableValidation
        DisableValidation = value
    End Sub

    ''' <summary>
    ''' The cache is cleared and the property is read at once, so the list is rebuilt now instead of
    ''' on next use. xx is discarded.
    ''' </summary>
    Public Sub StressChecksReset() Implements ILugBase.StressChecksReset
        _StressChecks = Nothing
        Dim xx = StressChecks
    End Sub

    ''' <summary>
    ''' The list is built once and cached. Its order is fixed: section (two bases), bearing, gross,
    ''' net, around-hole, single-plane and double-plane checks, then a weld or bolt check, then the
    ''' cheek weld check. Each collection holds one item per load. The AddCheck helpers are not
    ''' called here.
    ''' </summary>
    Protected Overridable ReadOnly Property StressChecks As List(Of ClsStressCheckCollection) Implements ILugBase.StressChecks
        Get
            If _StressChecks Is Nothing Then
                _StressChecks = New List(Of ClsStressCheckCollection)


                ' Validation stays disabled while the check objects are constructed and is turned
                ' back on after the last one is added.
                DisableValidation = True 'This is to deal with the creation of the ClsLocalStressWRC
                _StressChecks.Add(New ClsStressCheckCollection(
                    (From Load In Loads Select New ClsLugSectionPropertiesCollection(Me, Load, WorstCases, "Tensile & Bending")).ToList
                    ))
                _StressChecks.Add(New ClsStressCheckCollection(
                    (From Load In Loads Select New ClsLugSectionPropertiesCollection(Me, Load, WorstCases, "Normal & Shear")).ToList
                    ))

                _StressChecks.Add(New ClsStressCheckCollection(
                    (From Load In Loads Select New ClsBearingStress(Me, Load, WorstCases)).ToList
                    ))
                _StressChecks.Add(New ClsStressCheckCollection(
                    (From Load In Loads Select New ClsTensionOnGrossArea(Me, Load, WorstCases)).ToList
                    ))
                _StressChecks.Add(New ClsStressCheckCollection(
                    (From Load In Loads Select New ClsTensionOnNetArea(Me, Load, WorstCases)).ToList
                    ))
                _StressChecks.Add(New ClsStressCheckCollection(
                    (From Load In Loads Select New ClsTensionAroundHole(Me, Load, WorstCases)).ToList
                    )) 'ASME

                _StressChecks.Add(New ClsStressCheckCollection(
                    (From Load In Loads Select New ClsSinglePlaneFracture(Me, Load, WorstCases)).ToList
                    )) 'AIST2

                _StressChecks.Add(New ClsStressCheckCollection(
                    (From Load In Loads Select New ClsDoublePlaneFracture(Me, Load, WorstCases)).ToList
                    )) 'AIST2

                ' Welded and bolted checks exclude each other. A welded lug gets the weld check
                ' only when IsFPWeld is False.
                If IsWelded Then 'Add Weld stress check
                    If IsFPWeld = False Then _StressChecks.Add(New ClsStressCheckCollection(
                    (From Load In Loads Select New ClsWeldStressLug(Me, Load, WorstCases)).ToList
                    )) 'weldstress
                ElseIf IsBolted Then
                    _StressChecks.Add(New ClsStressCheckCollection(
                                        (From Load In Loads Select New ClsBoltStressLug(Me, Load, WorstCases)).ToList
                                        )) 'BoltStress
                End If

                If IsCheekValid() Then
                    ' The cheek weld is checked with halved loads. For example, 10 kip becomes 5
                    ' kip. The factor is applied to Loads_PreTrig, taken from Loads.Clone, and not
                    ' to Loads.
                    Dim Loads_PreTrig = Loads.Clone
                    Loads_PreTrig.ApplyFactor(0.5)
                    _StressChecks.Add(New ClsStressCheckCollection(
                        (From Load In Loads_PreTrig Select New ClsWeldStressCheek(Me, Load, WorstCases)).ToList 'weldcheek
                        ))
                End If

                DisableValidation = False
            End If

            Return _StressChecks
        End Get
    End Property

    ''' <summary>
    ''' This adds one collection only when local stress is visible. "Line Loads" selects Bednar,
    ''' "WRC 537" selects WRC, and any other basis adds the None variant.
    ''' </summary>
    Protected Sub AddCheckLocalStress(_StressChecks As List(Of ClsStressCheckCollection))
        If IsLocalStressVisible = True Then
            Select Case LocalStressBasis
                Case "Line Loads"
                    _StressChecks.Add(New ClsStressCheckCollection(
                  (From Load In Loads Select New ClsLocalStressBednar(Me, Load, WorstCases)).ToList
                  ))
                Case "WRC 537"
                    _StressChecks.Add(New ClsStressCheckCollection(
                  (From Load In Loads Select New ClsLocalStressWRC(Me, Load, WorstCases)).ToList
                  ))
                Case Else
                    _StressChecks.Add(New ClsStressCheckCollection(
                  (From Load In Loads Select New ClsLocalStressNone(Me, Load, WorstCases)).ToList
                  ))
            End Select
        End If
    End Sub

    Protected Sub AddCheckWeldRepad(_StressChecks As List(Of ClsStressCheckCollection))
        ' A repad weld check is added only when a repad is selected.
        If IsRepad Then
            _StressChecks.Add(New ClsStressCheckCollection(
                (From Load In Loads Select New ClsWeldStressRepad(Me, Load, WorstCases)).ToList 'weldrepad
                ))
        End If
    End Sub

    Protected Sub AddCheckPipeStress(_StressChecks As List(Of ClsStressCheckCollection))
        ' The pipe axial bending check is added on every call, one item per load.
        _StressChecks.Add(New ClsStressCheckCollection(
            (From Load In Loads Select New ClsPipeAxialBending(Me, Load, WorstCases)).ToList
        ))
    End Sub

End Class

' Holds the damping inputs for a stack model: a structural damping criterion with its sub-options,
' an aerodynamic criterion with air density and a manual value, a vortex suppression device, and
' the number of modes. The constructor binds each input to a dropdown, entry or button. Setters
' store the field and then call Validate, and most also revalidate the per-mode DampFreqCol
' collection, so changing one input refreshes errors and raises change notifications for the
' values that depend on it. Per-mode structural damping is read through the default property Bs
' with a 1-based mode number. Bs picks a per-mode override, a tuned mass damper value or the
' criterion default from StrucDampingDefault, and the Calc and Param functions, InputEcho and the
' log decrement helpers all read it. FileIO reads and writes the inputs under a DAMPCRITERIA.
' prefix and converts per-mode overrides from older document layouts.
Imports System.Windows
Imports System.Windows.Media
<Serializable> Public Class ClsDamp_Criteria
    Inherits WPFNotificationsBaseRiser
    Implements IUserInput
    ''' <summary>
    ''' Structural criterion key, one of the Criteria_Struc_List values; StrucDampingDefault returns
    ''' Nothing for any other text.
    ''' </summary>
    Private _Criteria_Struc As String
    Private _STS_Lining As String
    Private _STS_Support As String
    ''' <summary>
    ''' 1-based position in CICIND_Option_String_List, kept in step with _CICIND_Option_String by
    ''' both of their setters.
    ''' </summary>
    Private _CICIND_Option As Integer
    Private _CICIND_Option_String As String
    Private _Criteria_Aero As String
    Private _Air_Dens As Double
    Private _Ba_Manual As Double
    ''' <summary>
    ''' May hold text outside Vortex_Device_List. The property getter masks that by reporting
    ''' "None", but Validate switches on this raw field, so the two can disagree.
    ''' </summary>
    Private _Vortex_Device As String
    Private _NumOfModes As Integer
    ''' <summary>
    ''' Owned collection of per-mode frequency and damping entries; its Parent always points back to
    ''' this object.
    ''' </summary>
    Private _DampFreqCol As ClsDampFreq_Collection

    Public Property Criteria_Struc As String
        Get
            Return _Criteria_Struc
        End Get
        Set(value As String)
            ' The collection is notified of the override change first, then revalidated, then this
            ' object, so errors reflect the new criterion; the null check covers the case where no
            ' collection is assigned.
            _Criteria_Struc = value
            If DampFreqCol IsNot Nothing Then
                DampFreqCol.OverrideDampingEnableChanged()
                DampFreqCol.Validate()
            End If
            Validate()
        End Set
    End Property
    ''' <summary>
    ''' A new list is built on each read. Its three keys are the cases that Bs and
    ''' StrucDampingDefault branch on.
    ''' </summary>
    Public ReadOnly Property Criteria_Struc_List As List(Of String)
        Get
            Dim col As New List(Of String)
            With col
                .Add("STS")
                .Add("CICIND")
                .Add("MANUAL")
            End With
            Return col
        End Get
    End Property
    Public Property Criteria_StrucUI As UIDropDown

    Public ReadOnly Property STS_Lining_List As List(Of String)
        Get
            Return New List(Of String) From {"UnLined", "LINED"}
        End Get
    End Property
    Public Property STS_Lining As String
        Get
            ' Any value not in the list, including Nothing on a fresh instance, is replaced with
            ' "UnLined". Contains is case-sensitive, so "Unlined" is reset too; both spellings
            ' count as unlined in StrucDampingDefault.
            If Not STS_Lining_List.Contains(_STS_Lining) Then
                _STS_Lining = "UnLined" 'Do not use me.STS_Lining as this will cause a loop
            End If
            Return _STS_Lining
        End Get
        Set(value As String)
            ' Only the collection is revalidated here, not this object.
            _STS_Lining = value
            If DampFreqCol IsNot Nothing Then
                DampFreqCol.Validate()
            End If
        End Set
    End Property
    Public Property STS_LiningUI As UIDropDown
    Public ReadOnly Property STS_Support_List As List(Of String)
        Get
            Dim col As New List(Of String)
            With col
                .Add("VERY RIGID")
                .Add("RIGID")
                .Add("ELASTIC")
                .Add("GUYED")
            End With
            Return col
        End Get
    End Property
    Public Property STS_Support As String
        Get
            ' Resets anything outside the list to "RIGID", so the final Else in
            ' StrucDampingDefault only ever sees "VERY RIGID".
            If Not STS_Support_List.Contains(_STS_Support) Then
                _STS_Support = "RIGID"  'Do not use me.STS_Support as this will cause a loop
            End If
            Return _STS_Support
        End Get
        Set(value As String)
            _STS_Support = value
            Validate()
            If DampFreqCol IsNot Nothing Then
                DampFreqCol.Validate()
            End If
        End Set
    End Property
    Public Property STS_SupportUI As UIDropDown
    Public Property CICIND_Option As Integer
        Get
            Return _CICIND_Option
        End Get
        Set(value As Integer)
            ' Zero or negative becomes 1. The value is then used as a 1-based index into the eight
            ' list entries, so it must stay within 1 to 8; for example, 3 selects "Lined
            ' w/Refractory Concrete (0.005)".
            If value <= 0 Then value = 1
            _CICIND_Option = value
            ' Goes through the CICIND_Option_String property, whose setter writes the
            ' _CICIND_Option field rather than this property, so the two setters do not call each
            ' other in a loop.
            CICIND_Option_String = CICIND_Option_String_List(_CICIND_Option - 1)
        End Set
    End Property
    ''' <summary>
    ''' The numbers in parentheses are the same values StrucDampingDefault returns for options 1 to
    ''' 8, in the same order.
    ''' </summary>
    Public ReadOnly Property CICIND_Option_String_List As List(Of String)
        Get
            Dim col As New List(Of String)
            With col
                .Add("Unlined, Uninsulated (0.002)")
                .Add("Unlined, Externally Insulated (0.003)")
                .Add("Lined w/Refractory Concrete (0.005)")
                .Add("Lined w/ Brickwork (0.015)")
                .Add("Steel Liner with Length/Dia < 26 (0.006)")
                .Add("Steel Liner with Length/Dia > 28 (0.002)")
                .Add("Coupled Group (0.004)")
                .Add("Guy Wire Supported (0.006)")
            End With
            Return col
        End Get
    End Property
    Public Property CICIND_Option_String As String

        Get
            Return _CICIND_Option_String
        End Get
        Set(value As String)
            _CICIND_Option_String = value
            ' IndexOf returns -1 for text not in the list, which gives option 0;
            ' StrucDampingDefault then falls to its Case Else value of 0.002.
            _CICIND_Option = CICIND_Option_String_List.IndexOf(CICIND_Option_String) + 1
            If DampFreqCol IsNot Nothing Then
                DampFreqCol.Validate()
            End If
        End Set
    End Property
    Public Property CICIND_Option_StringUI As UIDropDown
    ''' <summary>
    ''' ModeNum is 1-based: mode n reads DampFreqCol(n - 1) and Riser.TMDs(n - 1).
    ''' </summary>
    Default Public ReadOnly Property Bs(ModeNum As Integer) As Double
        'Structural Damping value for specific case
        Get
            Dim val As Double
            Select Case Criteria_Struc
                Case "MANUAL"
                    ' MANUAL takes the per-mode entry directly with no count check, so the
                    ' collection must hold at least ModeNum entries.
                    val = Me.DampFreqCol(ModeNum - 1).Damping
                Case Else
                    ' A per-mode override wins over both the device and the criterion. This early
                    ' Return skips the 0.001 floor below, so an overridden value comes back
                    ' unchanged.
                    If Me.DampFreqCol.Count >= ModeNum AndAlso Me.DampFreqCol(ModeNum - 1).OverrideDamping.Value Then
                        Return Me.DampFreqCol(ModeNum - 1).Damping
                    End If

                    Select Case Me.Vortex_Device
                        Case "Tuned Mass Damper"
                            ' An included TMD for this mode supplies its Btmd; an excluded one
                            ' falls back to the criterion default.
                            If Riser.TMDs(ModeNum - 1).Included Then  'Use TMD Value
                                val = Riser.TMDs(ModeNum - 1).Btmd
                            Else                                        'Use Default
                                val = Me.StrucDampingDefault
                            End If
                        Case Else
                            val = Me.StrucDampingDefault  'Use Default
                    End Select
            End Select
            ' Zero, negative and Nothing results are floored at 0.001, for example when
            ' StrucDampingDefault returns Nothing for an unknown criterion.
            If val <= 0.0 Then val = 0.001
            Return val
        End Get
    End Property
    ''' <summary>
    ''' For example, STS with RIGID support and UnLined lining gives 0.002, and STS with GUYED
    ''' support and LINED lining gives 0.007.
    ''' </summary>
    Public ReadOnly Property StrucDampingDefault As Double
        'Default Structural Damping Value directly from the selected criteria
        Get
            Select Case Criteria_Struc
                Case "MANUAL"
                    ' Bs never reaches this branch, because its MANUAL case reads DampFreqCol
                    ' directly; the value only appears as the reported default.
                    Return 0.001
                Case "STS"
                    If STS_Support = "GUYED" Then
                        If STS_Lining = "LINED" Then
                            Return 0.007
                        Else
                            Return 0.006
                        End If
                    ElseIf STS_Support = "ELASTIC" Then
                        If STS_Lining = "LINED" Then
                            Return 0.006
                        Else
                            Return 0.004
                        End If
                    ElseIf STS_Support = "RIGID" Then
                        If STS_Lining = "LINED" Then
                            Return 0.003
                        Else
                            Return 0.002
                        End If
                    Else    'VERY RIGID
                        If STS_Lining = "LINED" Then
                            Return 0.002
                        Else
                            Return 0.001
                        End If
                    End If
                Case "CICIND"
                    Select Case CICIND_Option
                        Case 1
                            Return 0.002
                        Case 2
                            Return 0.003
                        Case 3
                            Return 0.005
                        Case 4
                            Return 0.015
                        Case 5
                            Return 0.006
                        Case 6
                            Return 0.002
                        Case 7
                            Return 0.004
                        Case 8
                            Return 0.006
                        Case Else
                            Return 0.002
                    End Select
                Case Else
                    ' As a Double, Nothing converts to 0.0, which Bs then raises to 0.001.
                    Return Nothing  'Error Message, should not occur
            End Select
        End Get
    End Property
    Public ReadOnly Property Criteria_Aero_List As List(Of String)
        Get
            Return New List(Of String) From {"STS", "CICIND", "EURO", "MANUAL"}
        End Get
    End Property
    Public Property Criteria_Aero As String
        Get
            ' Whenever the dropdown reports InternalEnable as false, the stored value is
            ' overwritten with "EURO" on every read, whatever was set. The constructor's SetEnable
            ' delegate is false when the wind code is "Code_Wind_EURO".
            If Not Criteria_AeroUI.InternalEnable Then
                _Criteria_Aero = "EURO"  'set to the good default when viewed via web, not in view mode
            End If
            Return _Criteria_Aero
        End Get
        Set(value As String)
            _Criteria_Aero = value
            Validate()
        End Set
    End Property
    Public Property Criteria_AeroUI As UIDropDown
    Public Property Air_Dens As Double
        Get
            Return _Air_Dens
        End Get
        Set(value As Double)
            _Air_Dens = value
            Validate()
        End Set
    End Property
    Public Property Air_DensUI As UIEntry
    Public Property Ba_Manual As Double
        Get
            Return _Ba_Manual
        End Get
        Set(value As Double)
            _Ba_Manual = value
            Validate()
        End Set
    End Property
    Public Property Ba_ManualUI As UIEntry
    Public ReadOnly Property Vortex_Device_List As IEnumerable(Of String)
        Get
            Return New List(Of String) From {"None", "Helical Strakes", "Damping Pad", "Tuned Mass Damper", "Tuned Liquid Damper"}
        End Get
    End Property
    Public Property Vortex_Device As String
        Get
            ' Unrecognised text, including Nothing, reads as "None" (the list's first item)
            ' without changing the field.
            If _Vortex_Device.NotIn(Vortex_Device_List) Then
                Return Vortex_Device_List.First
            End If
            Return _Vortex_Device
        End Get
        Set(value As String)
            _Vortex_Device = value
            ' Leaving the TMD option clears Included on every TMD, so Bs stops taking TMD values
            ' for all modes. When Riser is Nothing, nothing is cleared.
            If _Vortex_Device <> "Tuned Mass Damper" And Me.Riser IsNot Nothing Then
                For Each TMD As ClsTMD In Me.Riser.TMDs
                    TMD.Included.Value = False
                Next
            End If
            Validate()
        End Set
    End Property
    Public Property Vortex_DeviceUI As UIDropDown
    Public ReadOnly Property StrakesBtn As String = "Click for Details"
    Private Sub StrakesBtnClick()
        ' Adds a default ClsStrake when the count checked here is zero, then edits
        ' Riser.Strakes(0) and revalidates so the device errors are refreshed.
        If GlobalValretroStack.StackSys.Riser.Strakes.Count = 0 Then Riser.Strakes.Add(New ClsStrake)
        WPFUserInput.Edit(Riser.Strakes(0), "Helical Strakes", "Parameters", "Description", "Value", "Units", True, True, True, True, 10, True, Nothing)
        Validate()
    End Sub
    Public Property StrakesBtnUI As UIButton
    Public ReadOnly Property PadBtn As String = "Click for Details"
    Private Sub PadBtnClick()
        ' Edits Riser.DampPad in place. No Validate follows, so its errors refresh only on the
        ' next Validate call.
        WPFUserInput.Edit(Riser.DampPad, "Damping Pad", "Parameters", "Description", "Value", "Units", False, True, True, True, 10, True, Nothing)
    End Sub
    Public Property PadBtnUI As UIButton
    Public ReadOnly Property TMDBtn As String = "Click for Details"
    Private Sub TMDBtnClick()
        WPFUserInputDG.Edit(Riser.TMDs, "Tuned Mass Damper", 500, 450, False, False, Nothing)
        'Update the include exclude of each mode with the TMD...
        For i = 0 To DampFreqCol.Count
            If Riser.TMDs.Count > i Then
                With Riser.TMDs(i)
                    If .Included Then
                        DampFreqCol(i).Damping = .Btmd
                        DampFreqCol(i).OverrideDamping.Value = False
                        RaisePropertyChanged("Bs")
                    End If
                End With
            End If
        Next
    End Sub
    Public Property TMDBtnUI As UIButton
    Public ReadOnly Property TLDBtn As String = "Click for Details"
    Private Sub TLDBtnClick()
        ' Creates a default ClsTLD when none exist, so that entry 0 is there for the editor.
        If Riser.TLDs.Count = 0 Then Riser.TLDs.Add(New ClsTLD)
        WPFUserInput.Edit(Riser.TLDs(0), "Tuned Liquid Damper", "Parameters", "Description", "Value", "Units", False, True, True, True, 10, True, Nothing)
    End Sub
    Public Property TLDBtnUI As UIButton

    Public Property NumOfModes As Integer
        Get
            Return _NumOfModes
        End Get
        Set(value As Integer)
            ' Pushes the count into DampFreqCol and resizes the TMD list with AdjustCount, so both
            ' follow this value; either target may be absent.
            _NumOfModes = value
            If Me.DampFreqCol IsNot Nothing Then
                Me.DampFreqCol.NumOfModes = value
            End If
            If Riser?.TMDs IsNot Nothing Then
                Riser.TMDs.AdjustCount(value)
            End If
            Me.Validate()
        End Set
    End Property
    Public Property NumOfModesUI As UIEntry

    Public Property DampFreqCol As ClsDampFreq_Collection
        Get
            Return _DampFreqCol
        End Get
        Set(value As ClsDampFreq_Collection)
            ' Setting Parent ties the assigned collection back to this object, as the constructor
            ' does for the initial one.
            _DampFreqCol = value
            _DampFreqCol.Parent = Me
        End Set
    End Property


    Public Overrides Sub Validate()
        ' DisableValidation acts as a re-entrancy guard: setters invoked inside this method, such
        ' as Criteria_Aero below, call Validate again and return at once.
        If Me.DisableValidation Then Exit Sub
        Me.DisableValidation = True
        Me.ClearErrorsAll()
        Me.Header = "Damping"
        ' Error keys are the property names, the same strings the constructor binds each UI entry
        ' to with NameOf.
        If NumOfModes <= 0 Then Me.AddError("NumOfModes", "Must be > 0", Me.Header)
        If Criteria_Aero = "MANUAL" And Ba_Manual <= 0 Then Me.AddError("Ba_Manual", "Must be > 0", Me.Header)
        ' Writes "EURO" through the setter; the Validate call inside that setter returns
        ' immediately because the guard is still set.
        If Me.Criteria_AeroUI.InternalEnable = False Then
            Criteria_Aero = "EURO"  'set to the good default when viewed via web, not in view mode
        End If
        ' The guard is lifted while the selected device's errors are gathered, then set again for
        ' the range check, the collection validation and the notifications.
        Me.DisableValidation = False

        ' Switches on the raw field, not the property, so an unrecognised device collects no
        ' device errors. Riser is touched only in the four device cases, which keeps construction,
        ' where the field is "None", from reaching it.
        Select Case Me._Vortex_Device
            Case "Tuned Mass Damper" : GetErrors(Me.Riser.TMDs, "TMDBtn", "", True)
            Case "Tuned Liquid Damper" : GetErrors(Me.Riser.TLDs, "TLDBtn", "", True)
            Case "Damping Pad" : GetErrors(Me.Riser.DampPad, "PadBtn", "", True)
            Case "Helical Strakes" : GetErrors(Me.Riser.Strakes, "StrakesBtn", "", True)
        End Select
        Me.DisableValidation = True
        ' Range check on air density in the same unit Air_DensUI uses, with the bounds and
        ' comparison operators passed as arguments.
        AcceptableRange("Air_Dens", Air_Dens, 0, 0.1, 0.0567, 0.0807, PublicUnits.Unit.Density.Pcf_kcm_4places, Me.Header, ">", "<=", ">=", "<=")
        ' The collection must be non-null here, which is why the constructor assigns _DampFreqCol
        ' before the first setter runs.
        DampFreqCol.Validate()
        RaisePropertyChanged("Criteria_Struc")
        RaisePropertyChanged("Vortex_Device")
        RaisePropertyChanged("NumOfModes")
        RaisePropertyChanged("Ba_Manual")
        RaisePropertyChanged("StrucDampingDefault")
        RaisePropertyChanged("StrakesBtn")
        RaisePropertyChanged("StrakesBtnUI")
        RaisePropertyChanged("PadBtn")
        RaisePropertyChanged("PadBtnUI")
        RaisePropertyChanged("TLDBtn")
        RaisePropertyChanged("TLDBtnUI")
        RaisePropertyChanged("TMDBtn")
        RaisePropertyChanged("TMDBtnUI")
        RaisePropertyChanged("Bs")
        IEntryHelper.RaisePropertyChangedAll(Me)
        Me.DisableValidation = False
    End Sub
    Public Sub New()
        ' Every UI object is created before any property setter runs, because Validate reads
        ' Criteria_AeroUI and DampFreqCol. The Col0Color and Col1Color brushes group the
        ' structural, aerodynamic, device and mode inputs by colour.
        Criteria_StrucUI = New UIDropDown(Me, NameOf(Criteria_Struc), "CriteriaStruc", "Select the criteria to be used for structural damping.  This criteria does not need to match any specific design code being used for your stack design, it's just a reference of some common values for damping provided by the codes listed here.  Each design code has their own criteria to follow for structural damping, and depending upon the criteria selected there will be additional options shown which must be specified by the user in order to determine the appropriate damping estimate.  If you do not see the criteria that you wish to use, then specify manual and you can manually enter the structural damping.", NameOf(Criteria_StrucUI)) With {.Description = "Structural Damping Criteria", .BindItemSource = NameOf(Criteria_Struc_List), .Col0Color = Brushes.Bisque, .Col1Color = Brushes.Bisque}
        ' SetVisibility shows the lining and support choices only while Criteria_Struc is "STS";
        ' the CICIND type appears only for "CICIND".
        STS_LiningUI = New UIDropDown(Me, NameOf(STS_Lining), "Lining", "Select the type of lining for the stack, which has a factor in the estimated structural damping.  In order to be considered a lined stack should have a minimum of the following:" & Environment.NewLine & Environment.NewLine & " 2 inch [50 mm] thick of 100 lb/ft^3 [1602 kg/m^3] density refractory" & Environment.NewLine & Environment.NewLine & "If this is not met, or it's unclear if the refractory meets this requirement, then recommend selecting unlined for the stack to be more conservative.", NameOf(STS_LiningUI)) With {.Description = "Stack Lining", .BindItemSource = NameOf(STS_Lining_List), .SetVisibility = Function(x As ClsDamp_Criteria) x.Criteria_Struc = "STS", .Col0Color = Brushes.Bisque, .Col1Color = Brushes.Bisque}
        STS_SupportUI = New UIDropDown(Me, NameOf(STS_Support), "Support", "Select the type of support, which plays a role in the estimate of structural damping.  If the stack is guy wire supported, then specify that option.  Otherwise, if the stack is free standing then select type type of base support.  Very Rigid = Supported on steel or has very stiff lateral guides on the stack.  Rigid = Bedrock, end-bearing piles or other rigid support conditions.  Elastic = Friction piles or mat foundations on soil or other elastic base support.", NameOf(STS_SupportUI)) With {.Description = "Support Type of Stack", .BindItemSource = NameOf(STS_Support_List), .SetVisibility = Function(x As ClsDamp_Criteria) x.Criteria_Struc = "STS", .Col0Color = Brushes.Bisque, .Col1Color = Brushes.Bisque}
        CICIND_Option_StringUI = New UIDropDown(Me, NameOf(CICIND_Option_String), "Type", "Select the type of stack that most closely reflects this stack.  The higher the damping value (shown in parenthesis) the better, but only if you can technically support the use of that value.  If the selection of the structural damping is too liberal (Too high of a value) then it could result in the stack having a vibration problem after installation.", NameOf(CICIND_Option_StringUI)) With {.Description = "Type of Stack", .BindItemSource = NameOf(CICIND_Option_String_List), .SetVisibility = Function(x As ClsDamp_Criteria) x.Criteria_Struc = "CICIND", .Col0Color = Brushes.Bisque, .Col1Color = Brushes.Bisque}
        Criteria_AeroUI = New UIDropDown(Me, NameOf(Criteria_Aero), "CriteriaAero", "Select the criteria to be used for Aerodynamic damping.  Each design code has their own criteria to follow for structural damping, and depending upon the criteria selected there will be additional options shown which must be specified by the user in order to determine the appropriate damping estimate.  The aerodynamic damping is only used for the along wind analysis, it is not considered for across wind (vortex shedding).", NameOf(Criteria_AeroUI)) With {.Description = "Aerodynamic Damping Criteria", .BindItemSource = NameOf(Criteria_Aero_List), .Col0Color = Brushes.LightSkyBlue, .Col1Color = Brushes.LightSkyBlue, .SetEnable = Function(x As ClsDamp_Criteria) GlobalValretroStack.StackSys?.Codes?.Code_Wind <> "Code_Wind_EURO"}
        Air_DensUI = New UIEntry(Me, NameOf(Air_Dens), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Density.Pcf_kcm_4places, "AirDens", "Specify the air density, which is used within the aerodynamic damping calculation.  At sea level the air density is 0.0765 lb/ft^3 [1.225 Kg/m^3]", NameOf(Air_DensUI)) With {.Description = "Air Density", .Col0Color = Brushes.LightSkyBlue, .Col1Color = Brushes.LightSkyBlue}
        Ba_ManualUI = New UIEntry(Me, NameOf(Ba_Manual), PublicConst.UITypes.DoubleU, PublicUnits.Unit.None.Places5, "Ba_manual", "Manually Specify the Aerodynamic Damping, this is completely under the control of the user.  A value of 1% damping would be entered as 0.01", NameOf(Ba_ManualUI)) With {.Description = "Manually Specified Aerodynamic Damping", .SetVisibility = Function(x As ClsDamp_Criteria) x.Criteria_Aero = "MANUAL", .Col0Color = Brushes.LightSkyBlue, .Col1Color = Brushes.LightSkyBlue}
        ' Set through the field, not the property, so no TMD clearing or validation runs yet.
        _Vortex_Device = "None"
        Vortex_DeviceUI = New UIDropDown(Me, NameOf(Vortex_Device), "VorDev", "If helical strakes are being used to disrupt vortices, then select the strake option here.  If a damper or damping device is being used then specify that here.  If neither strakes or a damper is being used, then select none.", NameOf(Vortex_DeviceUI)) With {.Description = "Damping/Vortex Disruption Device", .BindItemSource = NameOf(Vortex_Device_List), .Col0Color = Brushes.LightSalmon, .Col1Color = Brushes.LightSalmon}
        ' Each device button is visible only while Vortex_Device holds its option, and each runs
        ' its own private click handler.
        StrakesBtnUI = New UIButton(Me, NameOf(StrakesBtn), "Helical Strakes", "Click to enter the details for the Helical Strakes Suppression device.", NameOf(StrakesBtnUI)) With {.Description = "Helical Strakes Disruption Device Details", .ClickMethod = AddressOf StrakesBtnClick, .SetVisibility = Function(x As ClsDamp_Criteria) x.Vortex_Device = "Helical Strakes", .Col0Color = Brushes.LightSalmon, .Col1Color = Brushes.LightSalmon}
        PadBtnUI = New UIButton(Me, NameOf(PadBtn), "Damp Pad", "Click to enter the details for the Damp Pad Suppression device, as applicable.", NameOf(PadBtnUI)) With {.Description = "Damp Pad Device Details", .ClickMethod = AddressOf PadBtnClick, .SetVisibility = Function(x As ClsDamp_Criteria) x.Vortex_Device = "Damping Pad", .Col0Color = Brushes.LightSalmon, .Col1Color = Brushes.LightSalmon}
        TMDBtnUI = New UIButton(Me, NameOf(TMDBtn), "TMD", "Click to enter the details for the Tuned Mass Damper Suppression device.", NameOf(TMDBtnUI)) With {.Description = "TMD Device Details", .ClickMethod = AddressOf TMDBtnClick, .SetVisibility = Function(x As ClsDamp_Criteria) x.Vortex_Device = "Tuned Mass Damper", .Col0Color = Brushes.LightSalmon, .Col1Color = Brushes.LightSalmon}
        TLDBtnUI = New UIButton(Me, NameOf(TLDBtn), "TLD", "Click to enter the details for the Tuned Liquid Damper Suppression device, as applicable.", NameOf(TLDBtnUI)) With {.Description = "TLD Device Details", .ClickMethod = AddressOf TLDBtnClick, .SetVisibility = Function(x As ClsDamp_Criteria) x.Vortex_Device = "Tuned Liquid Damper", .Col0Color = Brushes.LightSalmon, .Col1Color = Brushes.LightSalmon}
        ' Set through the field so the value exists before NumOfModesUI is built and before the
        ' NumOfModes setter runs below.
        _NumOfModes = 3
        NumOfModesUI = New UIEntry(Me, NameOf(NumOfModes), PublicConst.UITypes.IntegerU, PublicUnits.Unit.Integer, "NumModes", "Specify the Number of Modes to be used in the analysis.  This will represent the maximum number of modes for all analysis (Vortex Shedding and Seismic).  The vortex shedding inputs have an option to indicate the number of modes to be considered for vortex shedding, which can be up to or including the value specified here. ", NameOf(NumOfModesUI)) With {.Description = "Number of Modes Considered in Analysis", .Col0Color = Brushes.LightSeaGreen, .Col1Color = Brushes.LightSeaGreen}
        ' Assigned through the field with Parent set inline, which bypasses the DampFreqCol
        ' setter.
        _DampFreqCol = New ClsDampFreq_Collection With {.Parent = Me}
        ' Validation is enabled before the setters below so that each of them validates.
        ' Criteria_Struc's setter already needs both the collection and Criteria_AeroUI.
        Me.DisableValidation = False
        Me.Criteria_Struc = "STS"
        Me.Criteria_Aero = "STS"
        Me.Air_Dens = 0.0765
        ' Per the trailing note, STS with RIGID support and UnLined lining gives a
        ' StrucDampingDefault of 0.002.
        Me.STS_Lining = "UnLined" '0.002
        Me.STS_Support = "RIGID"
        ' Through its setter, this also sets CICIND_Option_String to the first list entry.
        Me.CICIND_Option = 1
        Me.NumOfModes = 3
    End Sub

    ''' <summary>
    ''' Opens the damping menu on this instance and returns its Boolean result.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Return WPFDampingMenu.Edit(Me)
    End Function
    ''' <summary>
    ''' Me(ModeNum) reads the default Bs property, so ModeNum is 1-based. Out is optional and is
    ''' written only when supplied.
    ''' </summary>
    Public Function Calc_Bs(ModeNum As Integer, Optional ByRef Out As ClsOutput_Collection = Nothing, Optional Units As String = "ENGLISH") As Double 'Not Used in Calculations
        Dim Bs = Me(ModeNum)
        Out?.Add(Html.Subscript("β", "s"), $"Structural Damping of Mode # {ModeNum}", Bs, Units, PublicUnits.Unit.None.Places4)
        Return Bs
    End Function
    Public Function BsParam(ModeNum As Integer) As Parameter
        Dim Bs = Me(ModeNum)
        Return New Parameter(Html.Subscript("β", "s"), $"Structural Damping of Mode # {ModeNum}", Bs, PublicUnits.Unit.None.Places4)
    End Function
    Public Function Calc_Beta_Log_Dec(ModeNum As Integer, Optional ByRef Out As ClsOutput_Collection = Nothing, Optional Units As String = "ENGLISH") As Double 'Not Used in Calculations
        ' Log decrement δ = 2π·Bs; for example, Bs of 0.002 gives about 0.01257.
        Dim DampLogDec = (2 * Math.PI * Me(ModeNum))
        Out?.Add("δ", "Log Decrement Damping:   2 * PI * Bs", DampLogDec, Units, PublicUnits.Unit.None.Places4)
        Return DampLogDec
    End Function
    Public Function DampLogDec(ModeNum As Integer) As Parameter
        Dim D = (2 * Math.PI * Me(ModeNum))
        ' Same value as Calc_Beta_Log_Dec, but returned as a Parameter whose description embeds
        ' the Bs parameter text.
        Return New Parameter("δ", $"Log Decrement Damping: 2•π•{BsParam(ModeNum)}", D, PublicUnits.Unit.None.Places4)
    End Function

    Public Overrides Sub FileIO(prefix As String)
        ' All keys share the "DAMPCRITERIA." prefix appended to the caller's prefix; each LineIO
        ' call names a key and the default to use for it.
        prefix &= "DAMPCRITERIA."
        ValretroFileIO.LineIO(prefix & "CRITERIA_STRUC", Criteria_Struc, "STS")
        ValretroFileIO.LineIO(prefix & "CRITERIA_AERO", Criteria_Aero, "STS")
        ValretroFileIO.LineIO(prefix & "AIR_DENS", Air_Dens, 0.0765)
        ValretroFileIO.LineIO(prefix & "CICIND_OPTION", CICIND_Option, 1)
        ValretroFileIO.LineIO(prefix & "BA_MANUAL", Ba_Manual, 0.0)
        ValretroFileIO.LineIO(prefix & "NUMOFMODES", NumOfModes, 3)
        ' Vortex_Device, Criteria_Struc and NumOfModes are handled before the legacy block, whose
        ' conversion branches on them.
        ValretroFileIO.LineIO(prefix & "VORTEX_DEVICE", Vortex_Device, "None")
        ' The lining is stored under the key STS_STACK_TYPE.
        ValretroFileIO.LineIO(prefix & "STS_STACK_TYPE", STS_Lining, "UnLined")
        ValretroFileIO.LineIO(prefix & "STS_SUPPORT", STS_Support, "RIGID")

        Dim NF_Manual_Override As Boolean
        ' Only reading a document older than the version checked here takes this path: its single
        ' override flag and per-mode lists become per-mode override flags and values in
        ' DampFreqCol. Writing, or reading a newer document, hands the per-mode data to
        ' DampFreqCol.FileIO instead.
        If ValretroFileIO.ReadOrWrite = "READ" And Valretro_ApplicationInfo.AppInfo.DocumentVersion < 5554 Then
            'Need to convert these parameters to the new format
            Dim NfManualList As New List(Of String), BsManualList As New List(Of Double)
            ValretroFileIO.LineIO(prefix & "NF_MANUAL_OVERRIDE", NF_Manual_Override, False)    'Used to allow manual override of entries (set each entry... so throw away this boolean only field)
            ValretroFileIO.ListIO(prefix & "NF_MANUAL_LIST", NfManualList)
            ValretroFileIO.ListIO(prefix & "BS_MANUAL_LIST", BsManualList)
            If NF_Manual_Override Then
                For i = 0 To NumOfModes - 1
                    DampFreqCol(i).OverrideFrequency.Value = True
                    ' NfManualList holds strings converted with CDbl, and it is indexed directly,
                    ' so it needs at least NumOfModes entries.
                    DampFreqCol(i).Frequency = CDbl(NfManualList(i))
                Next
            Else
                For i = 0 To NumOfModes - 1
                    DampFreqCol(i).OverrideFrequency.Value = False
                Next
            End If
            ' With a TMD, every mode gets an override, and modes beyond the stored list default to
            ' 0.002. For example, two stored values and three modes give the third mode 0.002.
            If Me.Vortex_Device = "Tuned Mass Damper" Then
                For i = 0 To NumOfModes - 1
                    DampFreqCol(i).OverrideDamping.Value = True
                    DampFreqCol(i).Damping = If(BsManualList.Count >= i + 1, BsManualList(i), 0.002)
                Next
            Else
                ' MANUAL keeps the stored values as overrides; any other criterion clears the
                ' override so that Bs computes from the criterion.
                If Me.Criteria_Struc = "MANUAL" Then
                    For i = 0 To NumOfModes - 1
                        DampFreqCol(i).OverrideDamping.Value = True
                        DampFreqCol(i).Damping = BsManualList(i)
                    Next
                Else
                    For i = 0 To NumOfModes - 1
                        DampFreqCol(i).OverrideDamping.Value = False
                    Next
                End If
            End If
        Else
            DampFreqCol.FileIO(prefix)
        End If
    End Sub
    Public Function InputEcho(TOCLevel As Integer) As ClsOutput_Collection
        Dim Out As New ClsOutput_Collection
        ' A count mismatch is logged and repaired by reassigning NumOfModes on the collection
        ' before the loops below, which index DampFreqCol up to NumOfModes - 1.
        If Not DampFreqCol.Count = NumOfModes Then
            ValretroLog.ValretroLogAppend($"Error: DampFreqCol.Count ({DampFreqCol.Count}) is Less then the NumOfModes({NumOfModes})", False)
            If Valretro_ApplicationInfo.IsValretroMasterUser Then Stop
            DampFreqCol.NumOfModes = NumOfModes
        End If
        Out.AddHdr(TOCLevel,
                   "Damping Criteria",
                   "Damping Criteria:", "", "NEUTRAL", HorizontalAlignment.Left)
        Out.AddBlank()
        ' Only modes whose frequency override is set are listed.
        For i = 0 To NumOfModes - 1
            With DampFreqCol(i)
                If .OverrideFrequency Then
                    Out.Add("Mode # " & Str(i + 1), "Frequency entered Manually ", .Frequency, "ENGLISH", PublicUnits.Unit.Dynamic.Hz)
                End If
            End With
        Next
        Out.AddBlank()
        Out.AddLine("Structural Damping Criteria:")
        Select Case Criteria_Struc
            Case "STS"
                Out.AddLine("     Criteria:      ASME STS-1-2021")
                Out.AddLine("     Stack Type:   " & STS_Lining)
                Out.AddLine("     Support:      " & STS_Support)
            Case "CICIND"
                Out.AddLine("     Criteria:    CICIND")
                Select Case CICIND_Option
                    Case 1 : Out.AddLine("     Stack Description:    Unlined, Uninsulated")
                    Case 2 : Out.AddLine("     Stack Description:    Unlined Externally Insulated")
                    Case 3 : Out.AddLine("     Stack Description:    Lined with Refractory Concrete")
                    Case 4 : Out.AddLine("     Stack Description:    Line with Brickwork")
                    Case 5 : Out.AddLine("     Stack Description:    Steel Liner Length/ Dia < 26")
                    Case 6 : Out.AddLine("     Stack Description:    Steel Liner Length/ Dia > 28")
                    Case 7 : Out.AddLine("     Stack Description:    Coupled Group")
                    Case 8 : Out.AddLine("     Stack Description:    Guy Wire Supported")
                    Case Else : Out.AddLine("     Stack Description:    No valid option selected")
                End Select

            Case "MANUAL"
                Out.AddLine("     Criteria:    Value(s) Manually Entered by User")
            Case Else
                'Nothing
        End Select
        Dim Lst1 As New List(Of Object)
        Dim Lst2 As New List(Of Object)
        Dim Lst3 As New List(Of Integer)
        ' Rows run from mode 1 to NumOfModes because Bs is 1-based. The second column is Bs·2π;
        ' for example, 0.003 gives about 0.0188.
        For i = 1 To NumOfModes
            Lst3.Add(i)
            Lst1.Add(Me.Bs(i))
            Lst2.Add(Me.Bs(i) * 2 * Math.PI)
        Next
        With New ZalsaDex.Reports.Add.ClsTableData(Me, TOCLevel + 1, "", Nothing, "", False, False, True)
            .Cols.AddInteger(Lst3, "Mode", "")
            .Cols.AddCol("Bs", "Struc Damping", PublicUnits.Unit.None.Places4, 1, 1, Lst1)
            .Cols.AddCol("Ds", "Log Decrement Damping", PublicUnits.Unit.None.Places4, 1, 1, Lst2)
            .Notes.AddLine("Log Decrement Damping = 2 * PI * Bs")
            Out.Add(.Output(Nothing, True))
        End With
        'Aerodynamic Damping Inputs
        Out.AddLine("Aerodynamic Damping Criteria: ")
        Out.AddLine("     (Only used in Along wind analysis, Not considered for vortex shedding) ")
        Out.AddBlank()
        ' Prints Criteria_Aero as read, so a disabled aerodynamic dropdown produces the EURO line.
        Select Case Criteria_Aero
            Case "STS" : Out.AddLine("     Criteria:   ASME STS-1-2021")
            Case "CICIND" : Out.AddLine("     Criteria:   CICIND 1999 'Model Code for Steel Chimneys'")
            Case "EURO" : Out.AddLine("     Criteria:   EN 1991-1-4")
            Case "MANUAL"
                Out.AddLine("     Criteria:   Manually Entered by User")
                ' Ba_Manual is printed only under MANUAL, the same condition under which
                ' Ba_ManualUI is visible.
                Out.AddLine("                 Ba : " & PublicUnits.Unit.None.Places4.SendStrToForm(Ba_Manual, False, False))
            Case Else
                'Nothing
        End Select
        Out.AddBlank()
        Return Out
    End Function

    ''' <summary>
    ''' Fixed note text that reads no state of this object.
    ''' </summary>
    Public Function Strake_Disclaimer() As ClsOutput_Collection
        Dim Out As New ClsOutput_Collection

        Out.AddLineMulti("Note: No further vortex shedding analysis is performed since strakes are used. It is up to the designer to determine if strakes are an acceptable solution.  Please note, strakes should not be used where there are possible interference effects from adjacent structures.  The strakes also need to be continuous helical strakes, not segmented.  The strakes must also meet the following minimums:")

        Out.AddLine("         •  Cover top 1/3 of stack      • Width = 0.1•Diameter")
        Out.AddLine("         •  Pitch = 5•Diameter          • 3 starts, 120° apart")
        Out.AddBlank()
        Return Out.[With]()
    End Function


    ''' <summary>
    ''' Lists all thirteen UI entries; Help passes this same sequence to the help builder.
    ''' </summary>
    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            Return New IEntry() {Criteria_StrucUI, STS_LiningUI, STS_SupportUI, CICIND_Option_StringUI, Criteria_AeroUI, Ba_ManualUI, Air_DensUI, Vortex_DeviceUI, StrakesBtnUI, PadBtnUI, TMDBtnUI, TLDBtnUI, NumOfModesUI}
        End Get
    End Property
    ''' <summary>
    ''' Builds introductory text, an article link and videos into one collection, then combines it
    ''' with the UserInput entries through HelpBuilder.Standard; the parameters only set the heading
    ''' level and the alignment.
    ''' </summary>
    Public ReadOnly Property Help(Optional ByVal TOCLevel As Integer = 0, Optional ByVal HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Dim OutOnError As New ClsOutput_Collection
            OutOnError.AddLineMulti("Steel stacks are often flexible structures and so the damping plays a very large role in the behavior of the stack.  Damping is a property of the structure and support (Soil, foundation, etc..) and these details are not usually known at the design stage for the stack with a great deal of accuracy.  The only way to accurately know the damping of a specific stack is to perform testing after it is constructed, but this is obviously not practical.  The normal practice is to make conservative assumptions about the damping using references.  Here is an article that discusses this topic in greater detail.  ")
            OutOnError.AddBlank()
            OutOnError.AddURL("Link to Article: ", "https://www.stackdesign.example/how-to-determine-damping/", "How to Determine Damping")
            OutOnError.AddBlank()
            OutOnError.AddVideo("K0cSsfzF7iQ")
            OutOnError.AddVideo("KPYii1C55vM")
            OutOnError.AddVideo("ic-f00tB56Y")
            OutOnError.AddVideo("9lUy58YjOOs")
            OutOnError.AddLineMulti("The following are inputs to help in determining the structural damping (used for along and across wind), aerodynamic damping (used ONLY for along wind), and natural frequencies.  The normal practice to allow ValretroStack to automatically calculate the frequencies; however, there are certain special circumstances where this is not desirable.  For example, a stack supported on an elevated structure may require the user to manually specify frequencies.  ValretroStack assumes the stack has a rigid base, but if the supporting structure is flexible then the frequency estimated by ValretroStack may be too high.  In this case, the user may choose to model the stack and supporting structure in a general purpose structural analysis software such as StaadPro or Risa3D, and then manually enter the frequencies into ValretroStack. ")

            Return HelpBuilders.HelpBuilder.Standard(Me.UserInput, "Damping Criteria", "Damping Criteria", "", "", OutOnError.[With](), TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

End Class

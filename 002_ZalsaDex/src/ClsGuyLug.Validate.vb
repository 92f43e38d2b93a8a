' Validates the inputs of a single or double guy lug mounted on a stack, and gives the radius from
' the stack centre to the lug hole. Validate clears earlier errors, then checks the radius, jaw
' width, hole diameter, cheek plate, weld and material. It uses hardware limits only when both
' GuyHardware and GuySettings exist and the termination is not "Custom". Then it runs checks for
' the chosen lug type and raises change notifications so the view refreshes its visibility and
' error state. IsCheek and IsStiff decide which of these checks apply.
Imports System.ComponentModel
Imports System.Diagnostics.CodeAnalysis
Imports System.Reflection
Imports System.Web.Services.Description
Imports System.Xml.Schema
Imports ZalsaDex.clsFyFu
Imports ZalsaDex.Elev_Supt
Imports ZalsaDex.PublicUnits

Partial Public Class ClsGuyLug
    Inherits StackAttachDiscrete
    Implements IUserInput


    ''' <summary>
    ''' The inch dimensions are divided by 12 and added to half of StackOD, so StackOD must be in
    ''' feet and the result is in feet. The branch follows EffGuyLugType, whereas Validate branches
    ''' on GuyLugType.
    ''' </summary>
    Public ReadOnly Property RadiusCtrStackToHole(StackOD As Double) As Double
        Get

            If EffGuyLugType() = "Double" Then
                ' Double lug: the hole lies the stiffener depth plus the stiffener-to-hole
                ' distance beyond the stack surface.
                Return StackOD / 2 + (StiffDepth_Hs + DistStiffToHole_Hl.Inches) / 12
            Else
                ' Single lug: the hole lies the band thickness plus the radial distance A beyond
                ' the stack surface.
                Return StackOD / 2 + (BandThk_Rt1 + RadialDistToHole_A) / 12
            End If
        End Get

    End Property

    Public Overrides Sub Validate() Implements IUserInput.Validate
        ' DisableValidation guards against re-entry: property-change notifications raised below
        ' can call Validate again, and the flag makes those nested calls return at once.
        If DisableValidation Then Exit Sub
        DisableValidation = True

        ClearErrorsAll()
        Header = "Guy Lug"

        ' With no lug, only the notifications run, so the view hides the lug fields. The flag must
        ' be reset on this early exit too, or later validation would be skipped.
        If GuyLugType = "None" Then
            Me.RaisePropertyChanged("Single_Visibility")
            Me.RaisePropertyChanged("Double_Visibility")
            Me.RaisePropertyChanged("All_Visibility")
            IEntryHelper.RaisePropertyChangedAll(Me)
            DisableValidation = False
            Exit Sub
        End If

        HardwareOverride.RaisePropertyChanged()

        'API 2C 3.5.1 - diameter of the mounting hole shall be sized for the common pin on which the guy assembly will be mounted.  Each hole diameter shall be 1/8"[3.2mm] max. greater than the nominal pin diameter.

        ValidateElevation("Elevation", Me.Elevation, Header)


        ' R must at least clear the hole, so its lower limit is half of Hd.
        Dim RadiusMin As Units.Length = Units.Length.From.Inches(HoleDia_Hd * 0.5)
        If GuySettings IsNot Nothing AndAlso GuyHardware IsNot Nothing AndAlso GuyHardware?.StackTermination <> "Custom" Then
            ' The upper limit keeps the lug edge inside the hardware jaw. For example, jaw depth 3
            ' in and inside clearance 0.5 in give rMax 2.5 in; with Hd 1.25 in, R must lie between
            ' 0.625 and 2.5 in.
            Dim rMax As Double = JawDepth.Inches - GuySettings.Inside_Clearance.Inches
            If (Radius_R.Inches > rMax) Or (Radius_R.Inches < RadiusMin.Inches) Then
                Dim tempstr As String = String.Format("Radius is checked to make sure that it's larger than Hole radius, and also that it allows hardware jaw depth ({0}) plus inside clearance of ({1})", JawDepth.DisplayUnit, GuySettings.Inside_Clearance.DisplayUnit)
                Radius_R.AddError(String.Format("{0}{1}{2} <= R <= {3}", tempstr, Environment.NewLine, RadiusMin.DisplayUnit, Unit.Length.In_mm.SendStrToForm(rMax)))

            End If
        Else
            ' Without hardware data, or for a custom termination, only the lower bound applies.
            Radius_R.ValueMeets(">=", RadiusMin, String.Format("R ({0}) >= {1}", Radius_R.DisplayUnit, RadiusMin.DisplayUnit))
        End If


        'Check that the Lug Thickness and Cheek Plate Thickness (if Installed) are compatible with the Jaw Width
        If (GuyHardware IsNot Nothing AndAlso GuySettings IsNot Nothing AndAlso GuyHardware.StackTermination <> "Custom") Then
            ' A cheek plate counts only when both its OD and thickness are positive. It sits on
            ' both faces, hence the 2x terms below.
            Dim CheekThk As Double = If(IsCheek, CheekThk_Tp, 0)
            ' These bounds keep the leftover jaw clearance (JawWidth - Bt - 2Tp) between Jaw_Min
            ' and Jaw_Max. For example, JawWidth 2, Tp 0.25, Jaw_Min 0.125 and Jaw_Max 0.5 give
            ' 1.0 <= Bt <= 1.375.
            Dim ThkMax As Double = JawWidth.Inches - 2 * CheekThk - GuySettings.Jaw_Min.Inches
            Dim ThkMin As Double = Math.Max(0, JawWidth.Inches - 2 * CheekThk - GuySettings.Jaw_Max.Inches)
            Dim CheekMax As Double = 0.5 * (JawWidth.Inches - LugThk_Bt - GuySettings.Jaw_Min.Inches)
            Dim CheekMin As Double = Math.Max(0, 0.5 * (JawWidth.Inches - LugThk_Bt - GuySettings.Jaw_Max.Inches))

            ' Bt gets an error only when it is out of range itself. Whenever cheeks are present,
            ' Tp gets the same combined message, since changing either value can fix the fit.
            If (LugThk_Bt > ThkMax Or LugThk_Bt < ThkMin Or CheekThk_Tp > CheekMax Or CheekThk_Tp < CheekMin) Then
                Dim tempstr As String = String.Format("The Hardware Jaw Width ({0}) is checked to make sure it is not too big (Clearance > {1}) or too small (Clearance < {2}).  Since the total thickness is comprised of the lug and 2x Cheek plate thickness, then adjusting either of these can solve the problem if following the guidance below:", JawWidth.DisplayUnit, GuySettings.Jaw_Max.DisplayUnit, GuySettings.Jaw_Min.DisplayUnit)
                Dim tempstr2 As String = ""
                Dim tempstr3 As String = ""
                If (IsCheek) Then
                    If (CheekThk_Tp > CheekMax Or CheekThk_Tp < CheekMin) Then
                        ' A negative CheekMax means the lug alone already leaves less than
                        ' Jaw_Min. The hint then gives the lug limit with the cheeks removed.
                        If CheekMax < 0 Then
                            tempstr2 = String.Format("If Cheek Plates are removed then max thickness for lug would become {0}", Unit.Length.In_mm.SendStrToForm(JawWidth.Inches - GuySettings.Jaw_Min.Inches))
                        Else
                            tempstr2 = String.Format("{0} <= Tp <= {1}", Unit.Length.In_mm.SendStrToForm(CheekMin), Unit.Length.In_mm.SendStrToForm(CheekMax))
                        End If
                    End If
                End If
                If (LugThk_Bt > ThkMax Or LugThk_Bt < ThkMin) Then
                    tempstr3 = String.Format("{0} <= Bt <=  {1}", Unit.Length.In_mm.SendStrToForm(ThkMin), Unit.Length.In_mm.SendStrToForm(ThkMax))
                    Me.AddError("LugThk_Bt", tempstr + Environment.NewLine + tempstr3 + Environment.NewLine + tempstr2, Header)
                End If
                If IsCheek Then
                    Me.AddError("CheekThk_Tp", tempstr + Environment.NewLine + tempstr3 + Environment.NewLine + tempstr2, Header)
                End If
            End If
        End If


        ' If only one of OD and thickness is positive, IsCheek is false and the other value is
        ' ignored. These are warnings, not errors.
        If (CheekOD_Pd <= 0 And CheekThk_Tp > 0) Then
            AddWarning("CheekThk_Tp", "Cheek OD is 0, therefore the Cheek Plate Thickness isn't used.", Header)
        End If
        If (CheekThk_Tp <= 0 And CheekOD_Pd > 0) Then
            AddWarning("CheekOD_Pd", "Cheek Thickness is 0, therefore the Cheek Plate OD isn't used.", Header)
        End If

        'Check the hole dia vs pin dia
        If GuyHardware IsNot Nothing AndAlso GuySettings IsNot Nothing AndAlso GuyHardware.StackTermination <> "Custom" Then
            ' Hd must exceed the pin diameter by between Hole_Min and Hole_Max.
            Dim minholeDia As Double = PinDia.Inches + GuySettings.Hole_Min.Inches
            Dim maxholeDiaInch As Double = PinDia.Inches + GuySettings.Hole_Max.Inches
            If HoleDia_Hd > maxholeDiaInch OrElse HoleDia_Hd < minholeDia Then
                Me.AddError("HoleDia_Hd", String.Format("The pin diameter ({0}) is checked to make sure the it's not too small (Clearance >= {1}) or too big (Clearance <= {2}){3}{4} <= Hd <= {5}", PinDia.DisplayUnit, GuySettings.Hole_Min.DisplayUnit, GuySettings.Hole_Max.DisplayUnit, Environment.NewLine, Unit.Length.In_mm.SendStrToForm(minholeDia), Unit.Length.In_mm.SendStrToForm(maxholeDiaInch)), Header)
            End If
        End If

        'determine cheek diameter
        'NOTE!  Cheek diameter could be checked in other ways, but currently, this will be the recommended check 

        If IsCheek AndAlso 0.5 * CheekOD_Pd + CheekThk_Tp > Radius_R.Inches Then
            Me.AddError("CheekOD_Pd", "Cheek OD must be <= 2*(R-Tp) = " & Unit.Length.In_mm.SendStrToForm(2 * (Radius_R.Inches - CheekThk_Tp)), Header)
        End If

        'Check Weld Size

        If IsStiff AndAlso Weld_Tw > LugThk_Bt Then
            Me.AddError("Weld_Tw", "Tw must not be > Bt = " & Unit.Length.In_mm.SendStrToForm(LugThk_Bt), Header)
        End If

        ' IndexOf returns -1 when Material is not in MaterialList, which also covers an empty
        ' selection.
        If MaterialList.IndexOf(Material) < 0 Then
            Me.AddError("Material", "No Material Selected", Header)
        End If

        Fuw.KSI.AcceptableRange(0, 84, 56, 84)

        ' "None" has already returned, so Case Else handles every other type as a single lug.
        Select Case GuyLugType

            Case "Double"

                ' The cheek must fit between the hole and the stiffener, less the weld and cheek
                ' thickness.
                Dim maxWd_cheek As Double = 2 * (DistStiffToHole_Hl.Inches + StiffDepth_Hs - Weld_Tw - CheekThk_Tp)

                If IsCheek AndAlso CheekOdDouble > maxWd_cheek Then
                    Me.AddError("CheekOD_Pd", "Pd must be <= 2*(Hl+Hs-Tw-Tp) = " & Unit.Length.In_mm.SendStrToForm(maxWd_cheek), Header)
                End If
                Dim allThks As New List(Of Double) From {LugThk_Bt}
                ' The stiffener thickness limits the weld only when it is non-zero. The lug
                ' thickness always takes part, so Min never sees an empty list.
                If StiffThk_Ts <> 0 Then
                    allThks.Add(StiffThk_Ts)
                End If
                Dim minThk As Double = allThks.Min


                If Weld_Tw > (minThk) Then
                    Me.AddError("Weld_Tw", "Tw <= " & Unit.Length.In_mm.SendStrToForm(minThk), Header)
                End If


            Case Else 'single

                Dim allThks As New List(Of Double) From {LugThk_Bt}
                ' Only positive stiffener and band thicknesses join the list that limits the weld
                ' size.
                If StiffThk_Rt > 0 Then
                    allThks.Add(StiffThk_Rt)
                End If
                If BandThk_Rt1 > 0 Then
                    allThks.Add(BandThk_Rt1)
                End If
                Dim minThk As Double = allThks.Min

                If Weld_Tw > (minThk) Then
                    Me.AddError("Weld_Tw", "Tw <= " & Unit.Length.In_mm.SendStrToForm(minThk), Header)
                End If


                ' The cheek OD is limited by both the radial distance A and the distance to the
                ' top D, and the smaller of the two governs. When the two are equal, the D message
                ' is shown.
                Dim maxOD_A As Double = 2 * (RadialDistToHole_A - Weld_Tw - CheekThk_Tp)
                Dim MaxOD_D As Double = 2 * (DistTopToHole_D.Inches - Weld_Tw - CheekThk_Tp)
                If IsCheek AndAlso CheekOdSingle > Math.Min(maxOD_A, MaxOD_D) Then
                    If maxOD_A < MaxOD_D Then
                        Me.AddError("CheekOD_Pd", "Pd must be <= 2*(A-Tw-Tp) = " & Unit.Length.In_mm.SendStrToForm(maxOD_A), Header)
                    Else
                        Me.AddError("CheekOD_Pd", "Pd must be <= 2*(D-Tw-Tp) = " & Unit.Length.In_mm.SendStrToForm(MaxOD_D), Header)
                    End If
                End If


        End Select


        ' These notifications run after all checks, so the view shows the new errors and
        ' visibility. The flag is then cleared so the next edit can validate again.
        Me.RaisePropertyChanged("Single_Visibility")
        Me.RaisePropertyChanged("Double_Visibility")
        Me.RaisePropertyChanged("All_Visibility")
        IEntryHelper.RaisePropertyChangedAll(Me)
        DisableValidation = False

    End Sub

    ''' <summary>
    ''' Returns an empty string for any type other than "Double" or "Single".
    ''' </summary>
    Private ReadOnly Property GuyLugDescription As String
        Get
            Dim tempStr As String = ""
            Select Case GuyLugType
                Case "Double"
                    tempStr = "Double Guy Lug"
                Case "Single"
                    tempStr = "Single Guy Lug"
                Case Else
                    tempStr = ""
            End Select
            Return tempStr
        End Get
    End Property

    Private ReadOnly Property IsCheek As Boolean
        Get
            Return CheekOD_Pd > 0 And CheekThk_Tp > 0 'Checks whether there is a Cheek Plate installed
        End Get
    End Property

    Private ReadOnly Property IsStiff As Boolean
        Get
            ' A single lug counts as stiffened by a stiffener or a band. A double lug needs both a
            ' stiffener thickness and a depth. Any other type returns False.
            Select Case GuyLugType
                Case "Single"
                    Return (StiffThk_Rt > 0 Or BandThk_Rt1 > 0)

                Case "Double"
                    Return (StiffThk_Rt > 0 And StiffDepth_Hs > 0)

            End Select
            Return False

        End Get
    End Property

End Class

''' <summary>
''' Lift Analysis for Stress and Deflection
''' </summary>
<Serializable>
Partial Public Class ClsLift : Inherits WPFNotificationsBaseRiser : Implements IUserInput

    Public Sub New()
        Me.Defaults()
    End Sub
    ''' <summary>
    ''' Parent is assigned before Defaults runs. Anything that Defaults reads through the parent,
    ''' such as RiserHt by way of LiftUpr, can therefore use it.
    ''' </summary>
    Public Sub New(_Parent As Object)
        Parent = _Parent
        Me.Defaults()
    End Sub

    ''' <summary>
    ''' Backing fields for the lift inputs. Each public setter stores its value here and then calls
    ''' Validate, so every edit re-runs the full set of lift checks.
    ''' </summary>
    Private _ImpactFac As Double
    Private _LiftUpr As Double
    Private _LiftLwr As Double
    Private _UprLongOffset As Double
    Private _LwrRadOffset As Double
    Private _StressFac As Double
    Private _DeflBeam As Double
    Private _DeflCant As Double

    Public Property Active As Boolean = False
    Public Property ImpactFacUI As New UIEntry(Me, "ImpactFac", PublicConst.UITypes.DoubleU, PublicUnits.Unit.None.Places3, "Impact Factor", "Specify the impact factor that is to be used when checking the stress on the riser during lift.  " _
     & "Since lifts may not be completely smooth, the impact factor allows for increases in the weight to be considered due to 'Impact'.   " _
     & "A typical value for impact is 1.5 which would be equivalent to increasing the dead weight by 50%.  " _
     & "Please note that if QualaTia is being used, then the impact factor does not apply to the lug design since the ASME BTH-1 standard has it's own safety factors included for lifting already. ", "ImpactFacUI") With {.Description = "Impact Factor for Lifting"}
    Public Property ImpactFac As Double
        Get
            Return _ImpactFac
        End Get
        Set(value As Double)
            _ImpactFac = value
            Me.Validate()
        End Set
    End Property

    Public Property LiftUprUI As New UIEntry(Me, "LiftUpr", PublicConst.UITypes.DoubleU, PublicUnits.Unit.Elevation.Flex3, "Elev_Lift", "Enter the elevation for the lifting.  " _
     & "Refer to the diagram in the help to determine the elevation that is to be entered relative to the lifting device. ", "LiftUprUI") _
    With {.Description = "Top Elevation for Lifting"}
    Public Property LiftUpr As Double
        Get
            ' When IsMatch reports the stored value as 0 (tolerance 0.01), the getter writes
            ' RiserHt into the field and returns it. An unset top lift elevation therefore reads
            ' as the riser height and stays that way afterwards.
            If IsMatch(_LiftUpr, 0, 0.01) Then _LiftUpr = RiserHt
            Return _LiftUpr
        End Get
        Set(value As Double)
            _LiftUpr = value
            Me.Validate()
        End Set
    End Property

    Public Property LiftLwrUI As New UIEntry(Me, "LiftLwr", PublicConst.UITypes.DoubleU, PublicUnits.Unit.Elevation.Flex3, "Elev_Lwr", "Enter the elevation for the tailing lug.  " _
     & "The elevation would be at the centerline of the lug hole for a tailing lug, or of trunnions are being used it would be the centerline of the trunnion pipe.", "LiftLwrUI") With {.Description = "Tailing Lug Elevation"}
    Public Property LiftLwr As Double
        Get
            Return _LiftLwr
        End Get
        Set(value As Double)
            _LiftLwr = value
            Me.Validate()
        End Set
    End Property

    Public Property UprLongOffsetUI As New UIEntry(Me, "UprLongOffset", PublicConst.UITypes.Double, PublicUnits.Unit.Length.Ft_m_3places, "Offset_Lift", "Enter the offset along the axis of the stack cylinder from the lifting elevation entered to the actual centerline of the hole.  Refer to diagram in help.", "UprLongOffsetUI") With {.Description = "Lifting Point Offset"}
    Public Property UprLongOffset As Double
        Get
            Return _UprLongOffset
        End Get
        Set(value As Double)
            _UprLongOffset = value
            Me.Validate()
        End Set
    End Property
    Public Property LwrRadOffsetUI As New UIEntry(Me, "LwrRadOffset", PublicConst.UITypes.Double, PublicUnits.Unit.Length.Ft_m_3places, "Offset_Tail", "Enter the radial offset from the centerline of the stack to the center of the tailing lug hole.  Refer to diagram in help.", "LwrRadOffsetUI") With {.Description = "Tailing Point Offset"}
    Public Property LwrRadOffset As Double
        Get
            Return _LwrRadOffset
        End Get
        Set(value As Double)
            _LwrRadOffset = value
            Me.Validate()
        End Set
    End Property

    Public Property StressFacUI As New UIEntry(Me, "StressFac", PublicConst.UITypes.DoubleU, PublicUnits.Unit.None.Places3, "Fac", "This Is a stress factor that Is used in combination with " &
             "the stress code that Is being followed.  Please refer to the " &
             "Load Combination menu for a better understanding of the stress " &
             "factor.  Based upon Valretro's interpretation, the following values " &
             "are recommended:  ASME STS-2016 (1.33), CICIND 2010 (1.1), " &
             "Indian (1.8), ISO 13705 ASD (1.0), IS 13705 LRFD (1.5)", "StressFacUI") With {.Description = "Stress Factor To be used with Stress Code"}
    Public Property StressFac As Double
        Get
            Return _StressFac
        End Get
        Set(value As Double)
            _StressFac = value
            Me.Validate()
        End Set
    End Property

    Public Property DeflBeamUI As New UIEntry(Me, "DeflBeam", PublicConst.UITypes.DoubleU, PublicUnits.Unit.None.Places2, "Defl_Beam", "Between the lifting and tailing point the stack effectively acts as a simply supported beam.  " _
     & "Specify the deflection that is to be considered in this situation.  " _
     & "A typically value is L/200, in which case a value of 200 is entered.  " _
     & "For example, if a cantilever section is 10 m, then the deflection limit at the end would be 10 m / 200 = 0.05 m or 50 mm.", "DeflBeamUI") With {.Description = "Deflection Limit for Beam between Lift Points:  L/"}
    Public Property DeflBeam As Double
        Get
            ' A stored ratio of 0 becomes 200 on read, so the deflection formulas never divide by
            ' zero. For example, an unset DeflBeam over a 50 ft span gives 50 * 12 / 200 = 3 in.
            If IsMatch(_DeflBeam, 0, 0.01) Then _DeflBeam = 200
            Return _DeflBeam
        End Get
        Set(value As Double)
            _DeflBeam = value
            Me.Validate()
        End Set
    End Property

    Public Property DeflCantUI As New UIEntry(Me, "DeflCant", PublicConst.UITypes.DoubleU, PublicUnits.Unit.None.Places2, "Defl_Cant", "When there is a cantilever portion fo the stack, which is either the stack above the top lift point or below the bottom taling lug, then we specify the deflection limit for this region.  " _
     & "A typically value is L/200, in which case a value of 200 is entered.  " _
     & "For example, if a cantilever section is 10 m, then the deflection limit at the end would be 10 m / 200 = 0.05 m or 50 mm.", "DeflCantUI") With {.Description = "Deflection Limit for Cantilever:  L /"}
    Public Property DeflCant As Double
        Get
            ' Same zero-to-200 substitution as DeflBeam, applied to the cantilever ratio used
            ' above the top lift point and below the tailing point.
            If IsMatch(_DeflCant, 0, 0.01) Then _DeflCant = 200
            Return _DeflCant
        End Get
        Set(value As Double)
            _DeflCant = value
            Me.Validate()
        End Set
    End Property

    ''' <summary>
    ''' A new list is built on each read. The positions matter because LiftAngles is the 1-based
    ''' index into this list.
    ''' </summary>
    Public ReadOnly Property LiftAnglesList As List(Of String)
        Get
            Dim result As New List(Of String)
            With result
                .Add("0 Deg Only")
                .Add("0, 45 and 90 Deg")
                .Add("0 to 90 deg (10 Deg Increments)")
                .Add("0 to 90 Deg (5 Deg Increments)")
            End With
            Return result
        End Get
    End Property

    ''' <summary>
    ''' Only a cache. The getter always recomputes it from LiftAnglesString, which the dropdown
    ''' binds to.
    ''' </summary>
    Private _liftangles As Integer
    Public Property LiftAngles As Integer
        Get
            ' The value comes from the selected text, not from the field. For example, "0, 45 and
            ' 90 Deg" gives 2, and text not in the list gives IndexOf = -1, so 0.
            _liftangles = LiftAnglesList.IndexOf(LiftAnglesString) + 1
            Return _liftangles
        End Get
        Set(value As Integer)
            ' Zero or negative input falls back to option 3, the 10-degree increments. A value
            ' above 4 makes the list index fail, because only four options exist.
            If value <= 0 Then value = 3
            _liftangles = value
            LiftAnglesString = LiftAnglesList(value - 1)
        End Set
    End Property

    Public Property LiftAnglesString As String
    Public Property LiftAnglesUI As New UIDropDown(Me, "LiftAnglesString", "LiftAngles", "Select the lifting angles that are to be considered in the analysis.  " _
     & "As a stack rotates from the horizontal position to the vertical position, the stresses are changing throughout the structure.  " _
     & "Generally the worst case occurs when the stack is in the horizontal position, but there are cases where the worst case for the stack or lugs could occur at some other angle.  " _
     & "Checking at more angles will result in more analysis output, but it will ensure that the worst case is captured.", "LiftAnglesUI") With {.Description = "Lifting Angles to be considered in Analysis", .BindItemSource = "LiftAnglesList"}

    Public Property UseImpact As New Units.Boolean(Me, "DeflImpact", "Use the impact factor when checking deflection", "Typically the deflection is calculated just based upon dead load, but if the user wishes to take the more conservative approach of calculating the deflection based upon the dead load times impact factor then this option is checked.", "UseImpact")

    ''' <summary>
    ''' Fixed caption text that the button entry binds to by name.
    ''' </summary>
    Public ReadOnly Property QualaTiaBtn As String = "Set QualaTia Parameters"
    Public Property QualaTiaBtnUI As New UIButton(Me, "QualaTiaBtn", "QualaTia", "If this file is going to be imported into QualaTia for a detailed design/analysis of the lifting and tailing components, then click this button and specify the types of lifting/tailing components that are going to be used.  ", "QualaTiaBtnUI") With {.Description = "Export File to QualaTia for Lifting Lug Design", .ClickMethod = AddressOf QualaTiaBtnClick}
    Public Sub QualaTiaBtnClick()
        Dim x As New WPFValretroStackWiz

        Dim title As String = "" 'default title if not passed in
        ' Both IDs are handed to the launched form by reference. Whatever the user selects there
        ' comes back in these locals and is copied onto the properties below.
        Dim pageID As String = Me.LiftID   'current ID if it exists
        Dim fallbackID As String = Me.TailID 'if the user hits back, this is the ID that is used.

        'Keep in mind these functions are ByRef and modify pageID and fallbackID.. this is so that
        'we can reuse the same pageID every time on the form (usually modified by the user).
        x.LaunchForm(title, pageID, fallbackID, False, "Parameters used for QualaTia", "MECASTACK")
        'now modify the ID
        Me.TailID = fallbackID
        Me.LiftID = pageID
    End Sub


    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            ' Entries in the order they are presented. The same sequence is passed to the help
            ' builder in Help, so adding an input here also adds it to the help page.
            Return {ImpactFacUI, LiftUprUI, LiftLwrUI, UprLongOffsetUI, LwrRadOffsetUI, StressFacUI, DeflBeamUI, DeflCantUI, LiftAnglesUI, UseImpact, QualaTiaBtnUI}

        End Get
    End Property
    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            ' The text, images and blanks added below form the introduction. HelpBuilder.Standard
            ' combines it with the per-input help drawn from UserInput.
            Dim AllHelp As New ClsOutput_Collection 'this is what will be returned. The main purpose of this function
            '... is to construct this object.
            With New ClsOutput_Collection
                .AddLineMulti("A lift analysis checks the stack for the lifting condition, to ensure that the stack has adequate structural integrity to keep stress and deflection to an acceptable level.", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
                .AddBlank()
                .AddImage("Lifting_Images", 350, System.Windows.HorizontalAlignment.Center)
                .AddImage("Offset_Tailing", 350, System.Windows.HorizontalAlignment.Center)
                .AddBlank()
                .AddLineMulti("Here are some sketches that are useful in understanding what elevations and offsets are to be entered:", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
                .AddBlank()
                .AddLineMulti("If the companion product QualaTia is leased by the user, then this analysis can then be exported to QualaTia so that detailed design of the lifting lug/trunnion and tailing lug can be performed.", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)

                Return HelpBuilders.HelpBuilder.Standard(UserInput, "Lift Analysis", "Lift Analysis", "", "", .[With](), TOCLevel, HeaderTextHorizontalAlignment)
            End With
        End Get
    End Property
    Public Overrides Sub Validate()
        ' The flag guards against re-entry. While one validation runs, any Validate call reached
        ' from a property setter returns at once instead of recursing.
        If DisableValidation Then Exit Sub
        DisableValidation = True
        ' Earlier messages are cleared first, so only problems with the current values remain
        ' after this pass.
        Me.ClearErrorsAll()
        Me.Header = "Lifting"

        ' Errors are already cleared at this point. The flag must be released before leaving, or
        ' every later call would exit at the first line.
        If DisableLiftValidation Then
            DisableValidation = False
            Exit Sub
        End If

        ' The upper limits against the riser height are checked only when both the stack system
        ' and the riser exist. The lower bound of zero below is checked regardless.
        If GlobalValretroStack.StackSys IsNot Nothing AndAlso Me.Riser IsNot Nothing Then
            Me.ValueMeets("LiftUpr", LiftUpr, "<=", Riser.Ht, PublicUnits.Unit.Elevation.Flex3, Me.Header, "", True, False, 0.01)
            Me.ValueMeets("LiftLwr", LiftLwr, "<=", Riser.Ht, PublicUnits.Unit.Elevation.Flex3, Me.Header, "", True, False, 0.01)
        End If
        Me.ValueMeets("LiftLwr", LiftLwr, ">=", 0, PublicUnits.Unit.Elevation.Flex3, Me.Header, "", False, False, 0.01)

        ' This is only a warning. Zero or a negative offset is accepted, because trunnion lifts
        ' can have no longitudinal offset.
        If UprLongOffset <= 0 Then
            AddWarning("UprLongOffset", "Offset_Lift would typically be > 0 unless trunnions are being used for the lifting.", Header)
        End If

        ' With no stack system, a zero-foot length is used, so the radial offset is only required
        ' to be positive. With no riser, the ?. yields Nothing and the check is skipped.
        Dim DTail As Units.Length = If(GlobalValretroStack.StackSys IsNot Nothing, Me.Riser?.Dims.FindOD(LiftLwr, 0), Units.Length.From.Feet(0))

        If DTail IsNot Nothing Then
            ' The tailing offset is compared with half of the diameter found at the tailing
            ' elevation. For example, a 4 ft diameter requires LwrRadOffset > 2 ft.
            Me.ValueMeets("LwrRadOffset", LwrRadOffset, ">", DTail.Feet / 2, PublicUnits.Unit.Length.Ft_m_Flex, Me.Header, "Typically larger than the cylinder radius", True, True, 0.01)
        End If

        ' Two checks on the same value with different flags. The first covers an impact factor
        ' that is not positive, the second a value below 1; the message text from ValueMeets
        ' distinguishes them.
        ValueMeets("ImpactFac", ImpactFac, ">", 0, PublicUnits.Unit.None.Places3, Header, "", True, False, 0.01)
        ValueMeets("ImpactFac", ImpactFac, ">=", 1, PublicUnits.Unit.None.Places3, Header, "", False, True, 0.01)

        ' The first check rejects a non-positive ratio. The second compares the ratio with the
        ' usual 200 and, given its flags, acts as a recommendation rather than a limit.
        ValueMeets("DeflBeam", DeflBeam, ">", 0, PublicUnits.Unit.None.Places3, Header, "", True, False, 0.01)
        ValueMeets("DeflBeam", DeflBeam, "=", 200, PublicUnits.Unit.None.Places3, Header, "", False, True, 0.01)

        ValueMeets("DeflCant", DeflCant, ">", 0, PublicUnits.Unit.None.Places3, Header, "", True, False, 0.01)
        ValueMeets("DeflCant", DeflCant, "=", 200, PublicUnits.Unit.None.Places3, Header, "", False, True, 0.01)


        ' Equal elevations also fail. The error is attached to both fields, and each message
        ' quotes the other field's current value so the user sees the bound.
        If LiftLwr >= LiftUpr Then
            AddError("LiftUpr", "Elev_Lift must be > Elev_Lwr (" & PublicUnits.Unit.Elevation.Flex3.SendStrToForm(LiftLwr, True, False) & ")", Header)
            AddError("LiftLwr", "Elev_Lwr must be < Elev_Lift (" & PublicUnits.Unit.Elevation.Flex3.SendStrToForm(LiftUpr, True, False) & ")", Header)
        End If

        ' The recommended stress factor depends on the stress code in use. When no codes are
        ' loaded, StressFac is not checked at all.
        If GlobalValretroStack.StackSys?.Codes IsNot Nothing Then
            Dim NominalStress As Double
            ' For example, Code_Stress "CICIND10" recommends 1.1, and the check below flags a
            ' StressFac of 1.33 with a message quoting both values.
            Select Case GlobalValretroStack.StackSys.Codes.Code_Stress
                Case "STS16", "STS21", "NBCC20", "NBCC10", "NBCC15"
                    NominalStress = 1.33
                Case "CICIND10"
                    NominalStress = 1.1
                Case "INDIAN"
                    NominalStress = 1.8
                ' For this code, the factor depends on the method selected in its settings:
                ' exactly "Allowable Stress" gives 1, and any other method gives 1.33.
                Case "ISO13705"
                    'LRFD method has combined load factors which is typically
                    '  0.6* Dead + 1.3 * Seismic + 1.4 * Wind.   We work with the
                    'prefactored loads here, so 1.33 is used.
                    'For ASD method, then we use 1
                    If GlobalValretroStack.StackSys.Codes.Stress_ISO13705.Method = "Allowable Stress" Then
                        NominalStress = 1
                    Else
                        NominalStress = 1.33
                    End If

                ' Any code not listed here is compared against a factor of 1.
                Case Else

                    NominalStress = 1
            End Select

            ' The message quotes the raw field _StressFac next to the recommendation and ends with
            ' a line break.
            Me.ValueMeets("StressFac", StressFac, "=", NominalStress, PublicUnits.Unit.None.Places3, Me.Header, String.Format("The Stress Factor is specified as {0} , And the recommended value for this standard is  {1} .{2}", _StressFac, NominalStress, System.Environment.NewLine), True, True, 0.01)
        End If

        ' Listeners are notified after the checks because the getters may have replaced stored
        ' zeros. For example, LiftUpr may now read as RiserHt, and bound views need the new value.
        RaisePropertyChanged("LiftLwr")
        RaisePropertyChanged("LiftUpr")
        RaisePropertyChanged("DeflBeam")
        RaisePropertyChanged("DeflCant")
        RaisePropertyChanged("ImpactFac")
        RaisePropertyChanged("LwrRadOffset")
        RaisePropertyChanged("StressFac")
        ' Validation is re-enabled only on this path and in the early exit above. An exception
        ' thrown between them would leave it disabled.
        DisableValidation = False

    End Sub

    ''' <summary>
    ''' The weight, centre of gravity and lift/tail cylinder data are not edited through UserInput.
    ''' Within this class they are set only by FileIO.
    ''' </summary>
    Public Property Wt As Double
    Public Property COG As Double


    Public Property Lift_Dcyl As Double
    Public Property Lift_Tcyl As Double
    Public Property Lift_Matl As String

    Public Property Tail_Dcyl As Double
    Public Property Tail_Tcyl As Double
    Public Property Tail_Matl As String

    ''' <summary>
    ''' Form identifiers for the lifting and tailing components, exchanged with the form in
    ''' QualaTiaBtnClick and normalised in FileIO.
    ''' </summary>
    Public Property LiftID As String
    Public Property TailID As String

    ''' <summary>
    ''' Every assignment goes through its property setter, so Validate runs after each one. The
    ''' final line makes sure validation is left enabled whatever state the setters left behind.
    ''' </summary>
    Private Sub Defaults()
        'This sub's purpose is to allow re-defaulting of all

        LiftUpr = RiserHt
        LiftLwr = 0
        ImpactFac = 1.5
        LwrRadOffset = 0
        UprLongOffset = 0
        DeflBeam = 200
        DeflCant = 200

        ' Option 3 selects "0 to 90 deg (10 Deg Increments)" through the LiftAngles setter.
        LiftAngles = 3
        UseImpact.Value = False
        DisableValidation = False
    End Sub

    ''' <summary>
    ''' File I/O function.  If prefix is supplied, then this must have a period at the end of the prefix.
    ''' </summary>
    ''' <param name="prefix">Prefix end must have period.  Not specifying is fine because this is appended as default input.</param>
    Public Overrides Sub FileIO(ByVal prefix As String)
        ' The section tag is appended to the supplied prefix. For example, "RISER1." becomes keys
        ' such as "RISER1.LIFT.IMPACTFAC". An empty prefix gives "LIFT.IMPACTFAC".
        prefix = prefix & "LIFT."
        ValretroFileIO.LineIO(prefix & "IMPACTFAC", ImpactFac, 1)
        ValretroFileIO.LineIO(prefix & "LIFTUPR", LiftUpr, 0) 'No Elev_Feet
        ValretroFileIO.LineIO(prefix & "LIFTLWR", LiftLwr, 0) 'No Elev_Feet
        ' The stress factor uses the key SAFETYFAC, with a default of 1.5.
        ValretroFileIO.LineIO(prefix & "SAFETYFAC", StressFac, 1.5)
        ValretroFileIO.LineIO(prefix & "UPRLONGOFFSET", UprLongOffset, 0)
        ValretroFileIO.LineIO(prefix & "LWRRADOFFSET", LwrRadOffset, 0)
        ValretroFileIO.LineIO(prefix & "DEFLBEAM", DeflBeam, 200)
        ValretroFileIO.LineIO(prefix & "DEFLCANT", DeflCant, 200)
        ' LiftAngles goes through its property, so a stored 0 or negative value becomes option 3.
        ' Its default here is 1, while Defaults uses 3.
        ValretroFileIO.LineIO(prefix & "LIFTANGLES", LiftAngles, 1)
        UseImpact.All.LineIO(prefix & "USEIMPACT", False)
        ValretroFileIO.LineIO(prefix & "WT", Me.Wt, 0)
        ValretroFileIO.LineIO(prefix & "COG", COG, 0)
        ValretroFileIO.LineIO(prefix & "TAIL_DCYL", Tail_Dcyl, 36)
        ValretroFileIO.LineIO(prefix & "TAIL_TCYL", Tail_Tcyl, 0.1875)
        ValretroFileIO.LineIO(prefix & "TAIL_MATL", Tail_Matl, "A-36")
        ValretroFileIO.LineIO(prefix & "LIFT_DCYL", Lift_Dcyl, 36)
        ValretroFileIO.LineIO(prefix & "LIFT_TCYL", Lift_Tcyl, 0.1875)
        ValretroFileIO.LineIO(prefix & "LIFT_MATL", Lift_Matl, "A-36")

        ValretroFileIO.LineIO(prefix & "LIFTID", LiftID, "Lug_Cylinder_Trunnion")
        ' After the ID is processed, the numeric codes "1", "14" and "13" are mapped to their
        ' named lug types. Any other value is kept as it is.
        Select Case LiftID
            Case "1"
                LiftID = "Lug_Cylinder_Vertical"
            Case "14"
                LiftID = "Lug_Cylinder_Trunnion"
            Case "13"
                LiftID = "Lug_Cylinder_Stub"
        End Select

        ValretroFileIO.LineIO(prefix & "TAILID", TailID, "Lug_Cylinder_Longitudinal")
        ' The numeric tail codes "2" and "15" both map to the longitudinal lug. Like the lift
        ' mapping, this runs after the line is processed.
        If TailID.In("2", "15") Then TailID = "Lug_Cylinder_Longitudinal"

    End Sub

    ''' <summary>
    ''' Returns a list double (in ft) ordered by elevations in RisElems.  The list of elevations are based upon RiserElems.Elevation and extended to Me.RiserHt
    ''' or zero in element at zero.
    ''' </summary>
    ''' <param name="RisElems"></param>
    Public Function DeflLimit_List(RisElems As ClsRisElem_Collection) As List(Of Double)

        Dim result As New List(Of Double)
        ' The loop runs to Count inclusive, so the result has one more entry than there are
        ' elements. The extra final entry is for elevation 0, and an empty collection gives a
        ' single entry.
        For i = 0 To RisElems.Count

            Dim Elev As Double
            Dim RisElem As ClsRisElem

            If i <= RisElems.Count - 1 Then
                RisElem = RisElems(i)
                Elev = RisElem.Elevation
            Else
                Elev = 0
            End If

            Dim defl As Double
            ' Above the top lift point, the limit grows with the cantilever length. For example,
            ' with LiftUpr = 100 ft, Elev = 110 ft and DeflCant = 200, the limit is 10 * 12 / 200
            ' = 0.6 in.
            If Elev > LiftUpr Then
                defl = (Elev - LiftUpr) * 12 / DeflCant

            ElseIf Elev < LiftLwr Then
                defl = (LiftLwr - Elev) * 12 / DeflCant


            Else 'Element between upper and lower
                ' Between the lift points, every elevation, including the two points themselves,
                ' shares one limit based on the full span. For example, (100 - 20) * 12 / 200 =
                ' 4.8 in.
                defl = (LiftUpr - LiftLwr) * 12 / DeflBeam

            End If
            result.Add(defl)

        Next

        Return result

    End Function

    Function DeflectionLimit(ElevationFt As Double) As Units.Length

        Dim defl As Double

        ' The same three cases as DeflLimit_List, applied to one elevation. Input is in feet, the
        ' factor 12 converts it to inches, and the result is wrapped as a length below.
        If ElevationFt > LiftUpr Then
            defl = (ElevationFt - LiftUpr) * 12 / DeflCant

        ElseIf ElevationFt < LiftLwr Then
            defl = (LiftLwr - ElevationFt) * 12 / DeflCant


        Else 'Element between upper and lower
            defl = (LiftUpr - LiftLwr) * 12 / DeflBeam

        End If

        ' The computed inches become the default value of a new signed length labelled with a
        ' subscripted delta, so callers get a unit-aware quantity instead of a bare number.
        Return New Units.Length(Me, Html.Subscript("δ", "limit"), "Deflection Limit", Nothing, PublicConst.Sign.Signed, "DeflectionLimit") With {.SetDefaultValue = Units.Length.From.Inches(defl)}

    End Function

    ''' <summary>
    ''' Returns List of Elevations for (Lift Pts) based upon Me.LiftLwr and Me.LiftUpr
    ''' </summary>
    Function List_Elev() As List(Of Double)
        ' Always two entries, lower first. The order is not checked against LiftUpr here; Validate
        ' reports that case.
        Return {LiftLwr, LiftUpr}.ToList
    End Function

End Class

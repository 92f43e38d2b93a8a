' Holds the user's choice of tip-deflection limit rule for static loading and for vortex loading,
' along with the numeric parameter each rule needs, and turns those choices into deflection
' limits. Each criterion setter calls Validate, which clears old errors and range-checks only the
' parameter the active rule uses. FileIO stores the choices under keys built from a prefix.
' MaxTipDefl_Static and MaxTipDefl_Vortex build a tip limit in feet from a top diameter and a
' height. DeflLimit_List and DeflectionLimit scale that tip limit linearly with distance from the
' support elevation, returning inches.
Imports ZalsaDex.Units

''' <summary>
''' Defines the criteria that the deflection is limited against
''' </summary>
<Serializable>
Public Class ClsDefl_Criteria
    Inherits WPFNotificationsBase
    Implements IUserInput

#Region "Deflection Criteria"
    ''' <summary>
    ''' Define the basis for determining the maximum permissible deflection
    ''' </summary>
    Public Property Static_Criteria As String
        Get
            Return _Static_Criteria
        End Get
        Set(value As String)
            _Static_Criteria = value
            RaisePropertyChanged("Static_Criteria")
            Validate()
        End Set
    End Property
    Private _Static_Criteria As String

    ''' <summary>
    ''' These strings are the exact values tested by the Select Case blocks and by Validate, so a
    ''' renamed entry here must be renamed there too.
    ''' </summary>
    Public ReadOnly Property DeflCriteriaList As IEnumerable(Of String) = {"None", "Valretro", "Height", "Diameter"}
    Private ReadOnly Property StaticCriteriaToolTip As String = String.Format("Select the deflection criteria that is to be followed:{0}" &
                                               "None - Do not use any deflection limit{1}" &
                                               "Valretro - Valretro recommended limit (Self Supported: Stack Ht / 133, Guy Wire Supported: Stack Ht/100){2}" &
                                               "Height - Limit the deflection based upon the Stack Height divided by a value{3}" &
                                               "Diameter - Limit the deflection as a percentage of the stack top diameter.", Environment.NewLine, Environment.NewLine, Environment.NewLine, Environment.NewLine)

    ''' <summary>
    ''' The dropdown is tied to Static_Criteria by property name and takes its choices from
    ''' DeflCriteriaList by name, so both NameOf targets must keep existing.
    ''' </summary>
    Public Property Static_CriteriaUI As UIDropDown = New UIDropDown(Me, NameOf(Static_Criteria),
                                                                    "Static", StaticCriteriaToolTip, NameOf(Static_CriteriaUI)) With {
                                                                    .Description = "Static Deflection Limits",
                                                                  .BindItemSource = NameOf(DeflCriteriaList)}

    ''' <summary>
    ''' The visibility lambda makes this divisor field depend on the static criterion being
    ''' "Height"; its value is read only by that branch of MaxTipDefl_Static and by Validate.
    ''' </summary>
    Public Property Static_Height As Dimensionless = New Dimensionless(Me, "StaticHt",
                                                                                         "Limitation based upon Stack Ht:  Stack Ht /",
                                                                                         "The limit is stack height divided by the number entered in this field. For example, if 200 is entered, the limit is height / 200.  If the height is 100 ft, then the deflection limit is 100 ft / 200 = 0.5 ft [0.1524 m] or 6 inch [152 mm]",
                                                                                         PublicConst.Sign.UnSigned, NameOf(Static_Height)) With {.SetVisibility = Function(x As ClsDefl_Criteria) New Boolean?(x.Static_Criteria.In("Height")), .SetDefaultFlex3 = True}

    ''' <summary>
    ''' Used as a multiplier on the top OD in MaxTipDefl_Static, so the stored value acts as a
    ''' fraction, e.g. 0.05 times a 5 ft OD gives 0.25 ft.
    ''' </summary>
    Public Property Static_Diameter As Dimensionless = New Dimensionless(Me, "StaticDia",
                                                                                         "Limitation based upon Percentage of Diameter:  Top Stack OD x",
                                                                                         "The limit of stack based upon a percentage of diameter.  For example if 10% is entered and the top stack outer diameter is 5 ft [1.524 m], then the deflection limit is 0.5 ft [0.1524 m] or 6 inch [152 mm].  CICIND 2010 recommends 5% for critical chimneys, 10% for normal chimneys and 15% for low risk chimneys.",
                                                                                         PublicConst.Sign.UnSigned, NameOf(Static_Diameter)) With {.SetVisibility = Function(x As ClsDefl_Criteria) New Boolean?(x.Static_Criteria.In("Diameter")), .SetDefaultFlex3 = True}

    Public Property Vortex_Criteria As String
        Get
            Return _Vortex_Criteria
        End Get
        Set(value As String)
            ' Assigning a new vortex criterion re-runs Validate at once, so range errors on the
            ' vortex fields follow the current choice.
            _Vortex_Criteria = value
            Validate()
        End Set
    End Property
    Private _Vortex_Criteria As String

    Private ReadOnly Property VortexCriteriaToolTip As String = String.Format("Select the deflection criteria that is to be followed:{0}" &
                                               "None - Do not use any deflection limit{1}" &
                                               "Valretro - Valretro recommended limit (5% of Top Stack Diameter){2}" &
                                               "Height - Limit the deflection based upon the Stack Height divided by a value{3}" &
                                               "Diameter - Limit the deflection as a percentage of the stack top diameter.", Environment.NewLine, Environment.NewLine, Environment.NewLine, Environment.NewLine)

    ''' <summary>
    ''' Bound the same way as the static dropdown, sharing the same option list, so both loadings
    ''' offer identical choices.
    ''' </summary>
    Public Property Vortex_CriteriaUI As UIDropDown = New UIDropDown(Me, NameOf(Vortex_Criteria),
                                                                    "Vortex", VortexCriteriaToolTip, NameOf(Vortex_CriteriaUI)) With {
                                                                    .Description = "Vortex Deflection Limits",
                                                                  .BindItemSource = NameOf(DeflCriteriaList)}

    Public Property Vortex_Height As Dimensionless = New Dimensionless(Me, "VortexHt",
                                                                                         "Vortex Limitation based upon Stack Ht:  Stack Ht /",
                                                                                         "The limit is stack height divided by the number entered in this field. For example, if 200 is entered, the limit is height / 200.  If the height is 100 ft, then the deflection limit is 100 ft / 200 = 0.5 ft [0.1524 m] or 6 inch [152 mm]",
                                                                                         PublicConst.Sign.UnSigned, NameOf(Vortex_Height)) With {.SetVisibility = Function(x As ClsDefl_Criteria) New Boolean?(x.Vortex_Criteria.In("Height")), .SetDefaultFlex3 = True}

    Public Property Vortex_Diameter As Dimensionless = New Dimensionless(Me, "VortexDia",
                                                                                         "Vortex Limitation based upon Percentage of Diameter:  Top Stack OD x",
                                                                                         "The limit of stack based upon a percentage of diameter.  For example if 10% is entered and the top stack outer diameter is 5 ft [1.524 m], then the deflection limit is 0.5 ft [0.1524 m] or 6 inch [152 mm]",
                                                                                         PublicConst.Sign.UnSigned, NameOf(Vortex_Diameter)) With {.SetVisibility = Function(x As ClsDefl_Criteria) New Boolean?(x.Vortex_Criteria.In("Diameter"))}

#End Region

#Region "Help"
    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            ' The help content is built from the same UserInput list the form shows, so adding an
            ' entry there also adds it to the help.
            Return HelpBuilders.HelpBuilder.Standard(UserInput, "Deflection Criteria", "Deflection Criteria", "", "", Nothing, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property
#End Region

#Region "Validation"
    Public Overrides Sub Validate()
        ' Errors are cleared first so that errors left from a previously selected rule disappear
        ' when the user switches rules.
        ClearErrorsAll()
        ' Each range check sits under the criterion that uses it, so a hidden parameter with an
        ' out-of-range value never produces an error.
        If Static_Criteria = "Diameter" Then
            Static_Diameter.Places3.ValueMeets(">=", 0.01, "", True, False, 0.01)
            Static_Diameter.Places3.ValueMeets("<=", 10, "", False, False, 0.01)
        End If

        If Vortex_Criteria = "Diameter" Then
            Vortex_Diameter.Places3.ValueMeets(">=", 0.01, "", True, False, 0.01)
            Vortex_Diameter.Places3.ValueMeets("<=", 10, "", False, False, 0.01)
        End If
        ' The height divisor must lie between 1 and 200; a zero divisor would otherwise reach the
        ' division in the "Height" branch of MaxTipDefl_Static.
        If Static_Criteria = "Height" Then
            Static_Height.Places3.ValueMeets(">=", 1, "", True, True, 0.01)
            Static_Height.Places3.ValueMeets("<=", 200, "", False, True, 0.01)
        End If
        If Vortex_Criteria = "Height" Then
            Vortex_Height.Places2.ValueMeets(">=", 1, "", True, True, 0.01)
            Vortex_Height.Places2.ValueMeets("<=", 200, "", False, True, 0.01)
        End If
        ' Notification for all entries is raised after every check, so the form picks up the error
        ' state set above in one pass.
        IEntryHelper.RaisePropertyChangedAll(Me)
    End Sub

#End Region

#Region "File IO"
    Public Overrides Sub FileIO(ByVal prefix As String)
        ' Every key is prefixed by the caller's prefix plus this section name, so the same class
        ' can be stored under different parent paths.
        prefix &= "DEFL_CRITERIA."

        ' The third argument is the default used when no value is read; "Valretro" and the numeric
        ' defaults below match the constructor's defaults. The key strings, including their mixed
        ' case, are what the values are filed under, so they must stay as written.
        ValretroFileIO.LineIO(prefix & "STATIC_CRITERIA", Static_Criteria, "Valretro")
        Static_Height.Places3.LineIO(prefix & "STATIC_HEIGHT", 200)
        Static_Diameter.Places3.LineIO(prefix & "STATIC_DIAMETER", 0.05)
        ValretroFileIO.LineIO(prefix & "Vortex_CRITERIA", Vortex_Criteria, "Valretro")
        Vortex_Height.Places3.LineIO(prefix & "Vortex_HEIGHT", 200)
        Vortex_Diameter.Places3.LineIO(prefix & "Vortex_DIAMETER", 0.05)
    End Sub

#End Region


    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            Return {Static_CriteriaUI, Static_Height, Static_Diameter,
                    Vortex_CriteriaUI, Vortex_Height, Vortex_Diameter}
        End Get
    End Property
    ''' <summary>
    ''' Default Deflection Criteria
    ''' </summary>
    Public Sub New()
        ' The base constructor runs first so the notification and error machinery exists before
        ' the setters below call Validate.
        MyBase.New

#Region "Deflection Criteria"
        ' Setting the criteria runs Validate before the numeric defaults below are assigned.
        ' With "Valretro" selected, no range check applies, so the order has no effect on the
        ' result.
        Static_Criteria = "Valretro"

        Static_Height.Places3.Value = 200

        Static_Diameter.Places3.Value = 0.05

#End Region

        ' The header is the title shown for this input group.
        Header = "Deflection Criteria"

        Vortex_Criteria = "Valretro"

        Vortex_Height.Places3.Value = 200

        Vortex_Diameter.Places3.Value = 0.05
    End Sub
    ''' <summary>
    ''' Used to determine the tip deflection
    ''' </summary>
    ''' <param name="TopOD">The Top OD of the Stack</param>
    ''' <param name="Stack_Ht">The height of the Stack</param>
    ''' <returns>Maximum proposed tip deflection</returns>
    Private Function MaxTipDefl_Static(ByVal TopOD As Double, ByVal Stack_Ht As Double, ByVal NumGuys As Integer) As Length
        ' Lengths are created from feet, so TopOD and Stack_Ht are taken as feet. Any criterion
        ' not listed, including "None", falls to the zero limit.
        Select Case Static_Criteria
            Case "Valretro"
                ' Guyed stacks get the looser limit. Example with a 100 ft height: guyed gives 100
                ' / 100 = 1 ft, self-supported gives 100 / 133 ≈ 0.752 ft.
                If NumGuys > 0 Then
                    Dim MaxDefl As New Length(Me, "MaxDefl", "Limitation based upon Stack Ht: Stack_Ht / 100", Nothing, PublicConst.Sign.Signed, NameOf(MaxTipDefl_Static)) With {
                    .SetDefaultValue = Length.From.Feet(Stack_Ht / 100)}
                    Return MaxDefl
                Else
                    Dim MaxDefl As New Length(Me, "MaxDefl", "Limitation based upon Stack Ht: Stack_Ht / 133", Nothing, PublicConst.Sign.Signed, NameOf(MaxTipDefl_Static)) With {
                    .SetDefaultValue = Length.From.Feet(Stack_Ht / 133)}
                    Return MaxDefl
                End If
            Case "Height"
                ' Example: height 100 ft with a divisor of 200 gives 0.5 ft; Validate keeps the
                ' divisor at 1 or more while this rule is selected.
                Dim MaxDefl As New Length(Me, "MaxDefl", $"Limitation based upon Stack Ht: Stack_Ht / {Static_Height}", Nothing, PublicConst.Sign.Signed, NameOf(MaxTipDefl_Static)) With {
                .SetDefaultValue = Length.From.Feet(Stack_Ht / Static_Height.Places3)}
                Return MaxDefl
            Case "Diameter"
                Dim MaxDefl As New Length(Me, "MaxDefl", $"Limitation based upon a % of Top OD: Stack_Top_OD x {Static_Diameter}", Nothing, PublicConst.Sign.Signed, NameOf(MaxTipDefl_Static)) With {
                .SetDefaultValue = Length.From.Feet(TopOD * Static_Diameter.Places3)}
                Return MaxDefl
            ' A zero limit is returned rather than Nothing, so callers can always read .Inches and
            ' multiply it by a scale factor.
            Case Else
                Dim MaxDefl As New Length(Me, "MaxDefl", "No Deflection Limit", Nothing, PublicConst.Sign.Signed, NameOf(MaxTipDefl_Static)) With {
                .SetDefaultValue = Length.From.Feet(0)}
                Return MaxDefl
        End Select
    End Function

    Public Function MaxTipDefl_Vortex(ByVal TopOD As Double, ByVal Stack_Ht As Double) As Length
        ' All branches label their result with the same subscripted delta symbol, so the echoed
        ' output shows one consistent name.
        Dim TipDefl As String = Html.Subscript("Δ", "limit")
        Select Case Vortex_Criteria
            ' The vortex Valretro limit is fixed at 5% of the top OD. Example: a 5 ft OD gives
            ' 0.25 ft.
            Case "Valretro"
                Dim MaxDefl As New Length(Me, TipDefl, $"Limitation based upon a % of Top OD: Stack_Top_OD x {PublicUnits.Unit.Percentage.SendStrToForm(0.05, False, False)}", Nothing, PublicConst.Sign.Signed, NameOf(MaxTipDefl_Vortex)) With {
                .SetDefaultValue = Length.From.Feet(TopOD * 0.05)}
                Return MaxDefl
            ' Example: height 60 ft with a divisor of 200 gives 0.3 ft.
            Case "Height"
                Dim MaxDefl As New Length(Me, TipDefl, $"Limitation based upon Stack Ht: Stack_Ht / {Vortex_Height}", Nothing, PublicConst.Sign.Signed, NameOf(MaxTipDefl_Vortex)) With {
                .SetDefaultValue = Length.From.Feet(Stack_Ht / Vortex_Height.Places3)}
                Return MaxDefl
            Case "None"
                Dim MaxDefl As New Length(Me, TipDefl, "No Deflection Limit", Nothing, PublicConst.Sign.Signed, NameOf(MaxTipDefl_Vortex)) With {
                .SetDefaultValue = Length.From.Feet(0)}
                Return MaxDefl
            ' Unlike the static method, any value not matched above, not only "Diameter", is
            ' handled with the diameter rule.
            Case Else
                Dim MaxDefl As New Length(Me, TipDefl, $"Limitation based upon a % of Top OD: Stack_Top_OD x {Vortex_Diameter}", Nothing, PublicConst.Sign.Signed, NameOf(MaxTipDefl_Vortex)) With {
                .SetDefaultValue = Length.From.Feet(TopOD * Vortex_Diameter.Places3)}
                Return MaxDefl
        End Select
    End Function

    ''' <summary>
    ''' NumGuys arrives as a Double and is truncated with CInt before reaching the guy-count test in
    ''' the static rule.
    ''' </summary>
    Public Function InputEcho(ByVal TOCLevel As Integer, ByVal StackOD As Double, ByVal NumGuys As Double) As ClsOutput_Collection
        Dim Output_Col As New ClsOutput_Collection
        Output_Col.AddHdr(TOCLevel, "Deflection Criteria", "Deflection Criteria:", "", "NEUTRAL", System.Windows.HorizontalAlignment.Left, Nothing, 12, General.HTMLFontStyle.Bold)
        Output_Col.AddBlank()
        Output_Col.AddLine("Deflection Criteria for Static Loading:", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
        ' The full global stack height is passed here, so the echo reports the unscaled tip
        ' limits, not the per-elevation values from DeflectionLimit.
        Output_Col.Add(MaxTipDefl_Static(StackOD, ElevationHelper.StackHtGlobal, CInt(NumGuys)))
        Output_Col.AddBlank()
        Output_Col.AddLine("Deflection Criteria for Vortex Loading:", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
        Output_Col.Add(MaxTipDefl_Vortex(StackOD, ElevationHelper.StackHtGlobal))
        Output_Col.AddBlank()
        Return Output_Col.With
    End Function
    ''' <summary>
    ''' Returns limits in inches: one per riser element, plus one more for the bottom of the last
    ''' element. Vortex selects which rule supplies the tip limit.
    ''' </summary>
    Public Function DeflLimit_List(ByVal RisElems As ClsRisElem_Collection, ByVal NumGuys As Integer, ByVal Vortex As Boolean, ByVal RisSupports As ClsSupport_Collection) As List(Of Double)
        Dim Deflection_limit_list As New List(Of Double)
        ' The OD of the first element is used as the top diameter for every entry in the list.
        Dim RiserOD As Double = RisElems(0).OD

        ' The loop runs to Count inclusive, so it makes Count + 1 passes; the extra pass is
        ' handled by the Else branch below.
        For RisElemIndex = 0 To RisElems.Count
            Dim ThisElem As ClsRisElem
            Dim ScaleFactor As Double
            Dim ElementBot As Double
            Dim SupportEl As Double
            ' The support elevation divides the stack into two segments, and each segment is
            ' scaled on its own.
            SupportEl = RisSupports.FindSupportEl()
            If RisElemIndex <= RisElems.Count - 1 Then
                ThisElem = RisElems(RisElemIndex)
                If ThisElem.Elevation > SupportEl Then
                    ' Above the support the factor grows from 0 at the support to 1 at the stack
                    ' top. Example: stack 100 ft, support 40 ft, element at 70 ft gives 30 / 60 =
                    ' 0.5.
                    ScaleFactor = (ThisElem.Elevation - SupportEl) / (GlobalValretroStack.StackSys.StackHt - SupportEl)
                Else
                    ' At or below the support the factor grows from 0 at the support to 1 at the
                    ' base. Example: support 40 ft, element at 10 ft gives 30 / 40 = 0.75.
                    ScaleFactor = (SupportEl - ThisElem.Elevation) / (SupportEl - 0)
                End If
            Else 'last top of stack
                ' On the extra pass the last element is reused, and its bottom elevation from
                ' ElBot decides the scale factor.
                ThisElem = RisElems(RisElemIndex - 1)
                ElementBot = RisElems.ElBot(ThisElem) 'get the bottom of the "previous element

                If ElementBot > SupportEl Then
                    ' When that bottom lies above the support, this entry's factor is 0, so it
                    ' adds a zero limit.
                    ScaleFactor = (0) / (GlobalValretroStack.StackSys.StackHt - SupportEl)
                Else
                    ScaleFactor = (SupportEl - ElementBot) / (SupportEl - 0)
                End If
            End If
            ' The segment length is passed as the height, so a height-based tip limit comes from
            ' the segment's length rather than the whole stack. The branch is chosen by
            ' ThisElem.Elevation, which on the extra pass is the last element's elevation.
            If Vortex Then
                'create a list of vortext deflection limits.  One for each riser elevation
                If ThisElem.Elevation > SupportEl Then
                    ' Example: segment 60 ft with the vortex "Height" rule and a divisor of 200
                    ' gives 0.3 ft = 3.6 in; at a factor of 0.5 this adds 1.8 in.
                    Deflection_limit_list.Add(ScaleFactor * MaxTipDefl_Vortex(RiserOD, GlobalValretroStack.StackSys.StackHt - SupportEl).Inches)
                Else 'the elevation is below the supprt
                    Deflection_limit_list.Add(ScaleFactor * MaxTipDefl_Vortex(RiserOD, SupportEl - 0).Inches)
                End If

            Else
                'this is a list of stativ deflection limits. One for each #of riser elements
                If ThisElem.Elevation > SupportEl Then
                    ' Example: segment 60 ft, self-supported "Valretro" gives 60 / 133 ≈ 0.451 ft
                    ' ≈ 5.41 in; at a factor of 0.5 this adds about 2.71 in.
                    Deflection_limit_list.Add(ScaleFactor * MaxTipDefl_Static(RiserOD, GlobalValretroStack.StackSys.StackHt - SupportEl, NumGuys).Inches)
                Else
                    Deflection_limit_list.Add(ScaleFactor * MaxTipDefl_Static(RiserOD, SupportEl - 0, NumGuys).Inches)
                End If
            End If

        Next
        Return Deflection_limit_list
    End Function

    ''' <summary>
    ''' Gives the limit at a single elevation with the same scaling as DeflLimit_List, so the two
    ''' stay consistent when given the same elevation.
    ''' </summary>
    Public Function DeflectionLimit(ByVal Riser As ClsRiser, ByVal ElevationFt As Double, ByVal IsVortex As Boolean, ByVal NumGuys As Integer) As Length
        Dim RisSupports As ClsSupport_Collection = Riser.Supports
        Dim RiserOD As Double = Riser.RisElems.Item(0).OD
        Dim SupportEl As Double = RisSupports.FindSupportEl()
        Dim ScaleFactor As Double
        ' The stack height comes from the global stack system, and the null-conditional yields
        ' Nothing if that system is not set.
        Dim StackHt As Double? = GlobalValretroStack.StackSys?.StackHt


        ' A point exactly at the support takes the lower branch and gets a factor of 0, so the
        ' limit there is zero.
        If (ElevationFt > SupportEl) Then
            ScaleFactor = (ElevationFt - SupportEl) / (StackHt - SupportEl)

        Else
            ScaleFactor = (SupportEl - ElevationFt) / (SupportEl - 0)
        End If
        ' A new Length is created on each call and only its inch value is set below, so the result
        ' is always expressed through inches.
        Dim TipDefl As Length = New Length(Me, Html.Subscript("δ", "limit"), "Deflection Limit", Nothing, PublicConst.Sign.Signed, NameOf(DeflectionLimit))
        ' The height argument is the length of the segment containing the elevation, matching the
        ' choice made in DeflLimit_List.
        If IsVortex Then
            If (ElevationFt > SupportEl) Then
                TipDefl.Inches.Value = ScaleFactor * MaxTipDefl_Vortex(RiserOD, StackHt - SupportEl).Inches

            Else
                TipDefl.Inches.Value = ScaleFactor * MaxTipDefl_Vortex(RiserOD, SupportEl - 0).Inches
            End If
        Else
            'static deflection
            If (ElevationFt > SupportEl) Then
                TipDefl.Inches.Value = ScaleFactor * MaxTipDefl_Static(RiserOD, StackHt - SupportEl, NumGuys).Inches
            Else
                TipDefl.Inches.Value = ScaleFactor * MaxTipDefl_Static(RiserOD, SupportEl - 0, NumGuys).Inches
            End If
        End If
        ' The returned object holds the scaled limit, e.g. 0.75 times the tip limit of a 40 ft
        ' lower segment for a point at 10 ft.
        Return TipDefl
    End Function
End Class

' Holds the cheek-plate inputs for a lug (on/off switch, outer diameter, hole diameter, thickness
' and fillet weld size) as entry objects and checks them against the parent lug's geometry and,
' when present, its shackle. Validate clears all errors, runs each ValueMeets check with an error
' text from the Error* properties, then raises property change for every entry. Those texts put
' unit-formatted numbers in their messages when a Parent exists and fall back to plain wording
' when not. The constructor creates the entries and defaults, and FileIO persists them under a
' "LugCheekPlates" key prefix.
Imports System.Windows
Imports ZalsaDex
Imports ZalsaDex.Units
<Serializable>
Public Class ClsCheekPlates : Inherits WPFNotificationsBase : Implements IUserInput

    Public Property IsCheek As [Boolean]
    Public Property Dc As Length
    ''' <summary>
    ''' Hl, L1 and L2 are subscripted HTML labels used only as text inside the error messages, never
    ''' as values.
    ''' </summary>
    Dim Hl = Html.Subscript("H", "l")
    Dim L1 = Html.Subscript("L", "1")
    Dim L2 = Html.Subscript("L", "2")
    ''' <summary>
    ''' Shown when Dc/2 + Twc exceeds L1 + L2; with Dc = 3 and Twc = 0.375 the message reports
    ''' 1.875. Placeholders {3} and {4} are the L1 and L2 labels, and {5} is the parent's L1 + L2.
    ''' </summary>
    Public ReadOnly Property ErrorDcL1L2 As String
        Get
            If Parent Is Nothing = False Then
                Return String.Format("The cheek plate radius including weld ({0}/2+{1} = {2} will not fit in the distance to the attachment ({3}+{4} = {5}. Resolve by by one or more of the following:" &
                    " 1) Decrease Cheek Diameter ({6}), 2) Increase Lug Dimension(s) ({7} and/or {8}), 3) Decrease Cheek Weld Size ({9})", Dc, Twc, PublicUnits.Unit.Length.In_mm.SendStrToForm(Dc.Inches / 2 + Twc.Inches),
                L1, L2, PublicUnits.Unit.Length.In_mm.SendStrToForm(Parent.L1.Inches + Parent.L2.Inches), Dc, L1, L2, Twc)
            Else
                Return String.Format("There is not sufficient room for the Cheek plate, please either decrease cheek plate diameter of increase lug dimensions {0} and/or {1}.", L1, L2)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Same check as ErrorDcL1L2, but against the parent's single Hl dimension, for lugs that
    ''' expose Hl as an entry.
    ''' </summary>
    Public ReadOnly Property ErrorDcHl As String
        Get
            If Parent Is Nothing = False Then
                Return String.Format("The cheek plate radius including weld ({0}/2+{1} = {2}) will Not fit In the distance To the attachment ({3} = {4}. Resolve by by one Or more Of the following:" &
                    " 1) Decrease Cheek Diameter ({5}), 2) Increase Lug Dimension ({6}), 3) Decrease Cheek Weld Size ({7})", Dc, Twc, PublicUnits.Unit.Length.In_mm.SendStrToForm(Dc.Inches / 2 + Twc.Inches), Hl, PublicUnits.Unit.Length.In_mm.SendStrToForm(Parent.Hl.Inches.value), Dc, Hl, Twc)
            Else
                Return "There is not sufficient room for the Cheek plate, please either decrease cheek plate diameter of increase lug dimension Hl."
            End If
        End Get
    End Property

    ''' <summary>
    ''' Shown when Dc/2 + Twc exceeds the parent lug's Radius, which Validate checks as Dc &lt;= 2 *
    ''' (Radius - Twc).
    ''' </summary>
    Public ReadOnly Property ErrorDcR As String
        Get
            If Parent Is Nothing = False Then
                Return String.Format("The cheek plate radius including weld ({0}/2+{1} = {2}) is larger than the radius of the lug ({3} = {4}).  Resolve by by one or more of the following:" &
                    " 1) Decrease Cheek Diameter ({5}), 2) Increase Lug Radius ({6}), 3) Decrease Cheek Weld Size ({7})", Dc, Twc, PublicUnits.Unit.Length.In_mm.SendStrToForm(Dc.Inches / 2 + Twc.Inches),
                Parent.Radius, PublicUnits.Unit.Length.In_mm.SendStrToForm(Parent.Radius.inches.Value), Dc, Parent.Radius, Twc)
            Else
                Return String.Format("There is not sufficient room for the Cheek plate, please either decrease cheek plate diameter ({0}) of increase lug radius.", Dc)
            End If
        End Get
    End Property

    Public Property Dh As Length
    ''' <summary>
    ''' Passed to the check that Dc is strictly greater than Dh; the numeric text reads the hole
    ''' size from Parent.dh rather than this class's Dh.
    ''' </summary>
    Public ReadOnly Property ErrorDh As String
        Get
            If Parent Is Nothing = False Then
                Return String.Format("The cheek plate diameter ({0} = {1}) is smaller than the hole diameter ({2} = {3}).  Resolve by by one or more of the following:" &
                    " 1) Increase Cheek Diameter ({4}), 2) Decrease Hole Diameter ({5})", Dc, PublicUnits.Unit.Length.In_mm.SendStrToForm(Dc.Inches.Value), Dh, PublicUnits.Unit.Length.In_mm.SendStrToForm(Parent.dh.inches.value), Dc, Dh)
            Else
                Return String.Format("The Cheek Plate Diameter ({0}) is smaller than the Hole Diameter ({1}).  Either increase cheek diameter ({2}) or decrease hole diameter ({3}).", Dc, Dh, Dc, Dh)
            End If
        End Get
    End Property
    Public Property Tc As Length
    Public Property Twc As Length

    ''' <summary>
    ''' These five entries are what Help documents and what the rest of the program sees as this
    ''' object's user input.
    ''' </summary>
    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            Return {IsCheek, Dc, Dh, Tc, Twc}
        End Get
    End Property

    Public ReadOnly Property Help(Optional TOCLevel As Integer = Nothing, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Return HelpBuilders.HelpBuilder.Standard(UserInput, , , , , , TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

    '1. Validation_template - Run within Each collection and OTHER errors which apply
    Public Overrides Sub Validate()
        ' The flag is set before any check, so a Validate call arriving while this one runs exits
        ' at once; it is cleared only at the end.
        If DisableValidation = True Then Exit Sub
        DisableValidation = True
        ClearErrorsAll()

        Header = "Cheek Plates"
        ' With cheek plates turned off no check runs, so the errors cleared above stay empty.
        If IsCheek = True Then


            'dh must be smaller than Dc
            Dc.Inches.ValueMeets(">", Dh.Inches, ErrorDh, True, False, 10 ^ -2)

            'Cheek plate thickness must be bigger than 0
            Tc.Inches.ValueMeets(">", 0, "", True, False, 10 ^ -2)

            ' The weld limit is taken with Tc as the thickness of both joined parts. Under the
            ' rule quoted in the message, a 0.5 in plate allows 0.4375 in, so the default 3/8 weld
            ' passes.
            Dim Max = New FilletWeldDimensions(Tc.Inches, Tc.Inches, True, True)

            'Cheek plate fillet weld thickness must be bigger than 0
            Twc.Inches.ValueMeets(">", 0, "", True, False, 10 ^ -2)
            'Cheek plate fillet weld thickness must be smaller than the thinist part
            Twc.Inches.ValueMeets("<=", Max.MaximumSize,
                                  "Fillet weld can not be bigger than the maximum sizes allowed in AISC 360-16." &
                                  "  For 0.25 in [6 mm] the max fillet is the thickness, for all others it's 0.0625 in [1.6 mm] less than the thinner of two parts joined.", False, False, 10 ^ -2)

            'The Dc, Tc and gap between jaws of Shackle all go into this calculations
            'The Dc should be smaller than the gap between the shackle plates
            'This is not true: this assumes the cheek plate is extra big to fill in the gaps.  If the cheek plate simply covers the hole, then a gap up to Dh is allowed
            If Parent Is Nothing = False Then
                ' Lugs that expose an Hl entry are limited by Hl, others by L1 + L2. Example: Hl =
                ' 2.5 and Twc = 0.375 give Dc <= 4.25.
                If IEntryHelper.UIEntriesContains(Parent.UIEntries, "Hl") = True Then
                    Dc.Inches.ValueMeets("<=", ((Parent.Hl.Inches - Twc.Inches) * 2), ErrorDcHl, False, False, 10 ^ -2)
                Else
                    Dc.Inches.ValueMeets("<=", ((Parent.L2.Inches + Parent.L1.Inches - Twc.Inches) * 2), ErrorDcL1L2, False, False, 10 ^ -2)
                End If
                ' Example: Radius = 2 and Twc = 0.375 give Dc <= 3.25.
                Dc.Inches.ValueMeets("<=", 2 * (Parent.Radius.Inches - Twc.Inches), ErrorDcR, False, False, 10 ^ -2)
                ' The minimum is the larger of Dh + 1 (0.5 in ring each side) and the diameter
                ' reaching midway from the hole to the edge. Example: Radius 2, Twc 0.375, Dh 1
                ' give max(2, (3.25 + 1) / 2) = 2.125.
                Dc.Inches.ValueMeets(">=", Math.Max(Parent.DhValue + 1, (2 * (Parent.Radius.Inches - Twc) + Parent.DhValue) * 0.5), "Typically the Cheek plate diameter would at least extend to mid-way between the lug hole and outer edge, or be at least 0.5 inch [12.7 mm] radial width, whichever is greater..", False, True, 10 ^ -2)
                ' GetParent may return Nothing, so the shackle lookup is null-conditional and the
                ' check below requires a non-null shackle.
                Dim Parent_lug = Parents.GetParent(Of LugBase)(Me)
                Dim shackle = Parent_lug?.Shackle
                'Is the RWLL = 0?  If so, then ignore
                'The Cheek plate thickness must accomodate the jaw width and then at least 1/8" clearance on each side
                'Using parent_lug thickness, and based on jaw_width
                'This only applies if the Shackle is entered by the user
                'Found out that IEntry.Value doesn't trigger RWLLChange event so it is not triggering unless others values are entered and triggering validation.  Instead we check for Has-a-value.
                If shackle IsNot Nothing And Not shackle?.Manual AndAlso shackle.RWLL.HasValue Then
                    Dim Width = shackle.JawWidth
                    Dim Min_jaw_gap As Length = shackle.Jmin
                    Dim Max_jaw_gap As Length = shackle.Jmax
                    ' Lug thickness, two cheek plates and the jaw gap must fill the jaw width.
                    ' Example: W = 3, T = 1, Jmin = 0.25 give Tc <= 0.875; Jmax = 1 gives Tc >=
                    ' 0.5.
                    Tc.Inches.ValueMeets("<=", (Width.Inches - Parent_lug.T.Inches - Min_jaw_gap.Inches) / 2, shackle.ErrorJmin, False, False, 10 ^ -2)
                    Tc.Inches.ValueMeets(">=", (Width.Inches - Parent_lug.T.Inches - Max_jaw_gap.Inches) / 2, shackle.ErrorJmax, False, False, 10 ^ -2)
                End If

            End If
        End If

        ' Raised once after every check, so bound views pick up all new errors together.
        IEntryHelper.RaisePropertyChangedAll(Me)
        DisableValidation = False
    End Sub

    ''' <summary>
    ''' Requires the switch on and all three sizes positive; Description returns "None" otherwise.
    ''' </summary>
    Public ReadOnly Property IsCheekValid As Boolean
        Get
            Return IsCheek And Dc.Inches > 0 AndAlso Tc.Inches > 0 AndAlso Twc.Inches > 0
        End Get
    End Property

    Public ReadOnly Property Description As String
        Get
            If IsCheekValid = False Then Return "None"
            ' With the defaults this formats Dc = 3 and Tc = 0.5 in the flexible inch/mm unit as
            ' "OD x Thk".
            Return $"{PublicUnits.Unit.Length.In_mm_Flex.SendStrToForm(Dc.Inches.Value, False)} OD x {PublicUnits.Unit.Length.In_mm_Flex.SendStrToForm(Tc.Inches.Value, False)} Thk"
        End Get
    End Property

#Region "Constructor"
    ''' <summary>
    ''' Each entry is owned by Me, and the visibility lambdas hide every size entry while IsCheek is
    ''' false. Dh is always disabled because it mirrors the lug hole.
    ''' </summary>
    Sub New()

        'Initialize values
        IsCheek = New [Boolean](Me, "IsChk", "Cheek Plates on the Lug", "Cheek", "IsCheek")
        Dc = New Length(Me, "Dc", "Cheek Plate Outer Diameter", $"Enter the outer diameter of the cheek plates. The cheek plates are reinforcement pads On Each side Of the lug, and they are used for the following:xing{Environment.NewLine}  * Decrease stresses around hole due to the loading on shackle pin{Environment.NewLine}  * Reduce excess movement of the shackle by filling up the area between the shackle jaws{Environment.NewLine}{Environment.NewLine}Refer to the key diagram for a graphical representation of cheek plates.", , "Dc") With {.SetVisibility = Function(x As ClsCheekPlates) x.IsCheek}

        Dh = New Length(Me, "Dh", "Hole Diameter", "Diameter of Hole, which will be the same as the Lug Hole Diameter", , "Dh") With {.SetEnable = Function(x As ClsCheekPlates) False, .SetVisibility = Function(x As ClsCheekPlates) x.IsCheek}
        Tc = New Length(Me, Html.Subscript("T", "c"), "Cheek Plate Thickness", $"Enter the thickness of the cheek plates. The cheek plates are reinforcement pads on each side of the lug, and they are used for the following:{Environment.NewLine}  * Decrease stresses around hole due to the loading on shackle pin{Environment.NewLine}  * Reduce excess movement of the shackle by filling up the area between the shackle jaws{Environment.NewLine}{Environment.NewLine}Refer to the key diagram for a graphical representation of cheek plates.", , "Tc") With {.SetVisibility = Function(x As ClsCheekPlates) x.IsCheek}
        Twc = New Length(Me, "Twc", "Cheek Plate Fillet Weld Size", $"Enter the size Of the fillet weld attaching the cheek plates To the lug. The cheek plates are reinforcement pads On Each side Of the lug, And they are used for the following:{Environment.NewLine}{vbCrLf}* Decrease stresses around hole due to the loading on shackle pin{Environment.NewLine}* Reduce excess movement of the shackle by filling up the area between the shackle jaws{Environment.NewLine}Refer to the key diagram for a graphical representation of cheek plates.", , "Twc") With {.SetVisibility = Function(x As ClsCheekPlates) x.IsCheek}


        'Defaults
        IsCheek.Value = True
        ' FileIO's fallbacks differ for two values: IsCheek False and Twc 0.25 instead of True and
        ' 3/8.
        Tc.Inches.Value = 0.5
        Twc.Inches.Value = 3 / 8
        Dc.Inches.Value = 3
        ' Validation is enabled only after every entry exists and holds its default.
        DisableValidation = False
    End Sub
#End Region

    ''' <summary>
    ''' Keys are built as prefix + "LugCheekPlates.&lt;name&gt;", with the second argument as each
    ''' value's fallback. Dh is not stored here since it follows the lug hole.
    ''' </summary>
    Public Overrides Sub FileIO(prefix As String)
        prefix &= "LugCheekPlates"
        IsCheek.All.LineIO(prefix & ".IsCheek", False)
        Dc.Inches.LineIO(prefix & ".Dc", 3)
        Tc.Inches.LineIO(prefix & ".Tc", 0.5)
        Twc.Inches.LineIO(prefix & ".Twc", 0.25)
    End Sub

    Public Function LineModulus() As ClsLineModulus
        ' Passes the weld ring as a circle of diameter Dc with weld size Twc, on axes r, n and b.
        Return New ClsLineModulus("Circle", Dc, Twc, Axes.r, Axes.n, Axes.b)
    End Function

End Class

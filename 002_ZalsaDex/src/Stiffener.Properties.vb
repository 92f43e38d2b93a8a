' Models one stiffener, defined as flat bars, a structural shape, a custom build-up of rectangles,
' or none, and supplies its entry lists, help, echo output and file persistence. Most setters pass
' the new value through MustBeIn against its list and then call Validate. Validate recomputes
' section properties, checks the inputs, records errors and raises change notifications. A
' DisableValidation flag stops the nested Validate calls that setters make while a run is already
' in progress. The Shape, Size and Config getters return values derived from StiffType, so stored
' fields only show through for structural shapes.
Imports System.Reflection
Imports ClosedXML.Excel


Partial Public Class Stiffener
    Inherits Module_StrucShapes.ShapeProperties
    Implements IUserInput

#Region " Create "


    ''' <summary>
    ''' Defaults are one 3 x 0.5 in bar at 3 in spacing, 100 F and A-36. FileIO has its own
    ''' fallbacks (70 F, 6 in spacing), so the two sets do not agree.
    ''' </summary>
    Private Sub DefaultValues()
        With Me
            .FlatQty.All.Value = 1
            .FlatDepth.Inches.Value = 3
            .FlatThk.Inches.Value = 0.5
            .FlatSpacing.Inches.Value = 3
            .Temperature.Fahrenheit.Value = 100
            ' Material goes through its setter, so this assignment also checks MaterialList and
            ' runs Validate.
            .Material = "A-36"
        End With
    End Sub

    Public Property Number As Integer
    Public Property StiffenerApplication As String
    Public Property TitlePrefix As String
        Get
            ' In VB, comparing a String to Nothing is also true for "", so an empty prefix falls
            ' back to StiffenerApplication as well.
            If _TitlePrefix = Nothing Then Return StiffenerApplication Else Return _TitlePrefix
        End Get
        Set(value As String)
            _TitlePrefix = value
        End Set
    End Property


#End Region


    Public Overrides ReadOnly Property IsVerStiff As Boolean
        Get
            Return (Not (IsRing))
        End Get
    End Property

    Private ReadOnly Property IsRing As Boolean
        Get
            ' Only these two application names count as rings; IsVerStiff treats every other
            ' application as vertical.
            Return StiffenerApplication.In("Stiffening Ring", "Breach Circumferential Stiffener")
        End Get
    End Property

    Private ReadOnly Property IsSkirt As Boolean
        Get
            Return StiffenerApplication.In("Skirt")
        End Get
    End Property


#Region " Stiffener Type "


    ''' <summary>
    ''' Every accepted type change revalidates, which also recomputes section properties for the new
    ''' type.
    ''' </summary>
    Public Overridable Property StiffType() As String
        Get
            Return _StiffType
        End Get
        Set(value As String)
            _StiffType = value.MustBeIn(StiffTypeList)
            Validate()
        End Set
    End Property


#End Region
#Region " Country "


#End Region
#Region " Shape "

    Public Overrides Property Shape As String
        Get
            ' Only "Structural Shape" exposes the stored _Shape. Any type outside the listed
            ' cases, such as "Custom", reads as "Custom".
            Select Case StiffType
                Case "Structural Shape"
                    Return _Shape
                Case "Flat Bar(s)"
                    Return "FLAT"
                Case "None"
                    Return "None"
                Case Else
                    Return "Custom"
            End Select
        End Get
        Set(value As String)
            ' The setter stores _Shape even when StiffType makes the getter ignore it, so the
            ' value comes back if the type returns to "Structural Shape".
            _Shape = value.MustBeIn(ShapeList)
            Validate()
        End Set
    End Property

#End Region
#Region " Size "

    Public Overrides Property Size As String
        Get
            Select Case StiffType
                Case "Structural Shape"
                    Return _SizeString
                Case "Flat Bar(s)"
                    ' The flat-bar size is built from the display strings of depth and thickness,
                    ' e.g. 3 and 0.5 in become "<depth> x <thickness>" in the current display
                    ' units.
                    Return $"{FlatDepth.DisplayUnit} x {FlatThk.DisplayUnit}"
                Case Else
                    Return "See detail"
            End Select
        End Get
        Set(value As String)
            _SizeString = value.MustBeIn(SizeList)
            Validate()
        End Set
    End Property

#End Region
#Region " Configuration "

    Public Overrides Property Config As String
        Get
            Select Case StiffType
                Case "Structural Shape"
                    Return _Config
                Case "Flat Bar(s)"
                    ' For two bars at 3 in spacing this reads "Qty=2 w/ Spacing=" followed by the
                    ' spacing's display string.
                    Return $"Qty={FlatQty.All.Value} w/ Spacing={FlatSpacing.DisplayUnit}"
                Case Else
                    Return ""
            End Select
        End Get
        Set(value As String)
            _Config = value
            Validate()
        End Set
    End Property

#End Region

#Region " Section Properties "


    ''' <summary>
    ''' Flat bars and "None" keep their current properties. Other types take either the simplified
    ''' calculation or the AISC table row for Size.
    ''' </summary>
    Public Sub UpdateSectionProperties(IsCorroded As Boolean)
        If StiffType.In("None", "Flat Bar(s)") Then Exit Sub
        If IsFlat() Then Exit Sub
        If UseSimplified(IsCorroded) Then
            UpdateShapeProperties(StrucShapeSimple.SectionProperties(Me, IsCorroded))
        Else
            Dim ss As Module_StrucShapes.ShapeProperties = Module_AISC_Shapes.AiscShapes.GetSectionProperties(Size)
            UpdateShapeProperties(ss)
        End If
    End Sub


#End Region

#Region " Dimensions "

    Private Function UseSimplified(IsCorroded As Boolean) As Boolean
        ' The AISC table is used only when all of these hold: Country is "American", the type is
        ' not flat, custom or none, the stiffener is uncorroded or CAValue is not above 0, and
        ' Size exists in the table. Example: an American structural shape with IsCorroded True and
        ' CAValue 0.0625 goes to the simplified path. Because Validate always passes True, any
        ' positive corrosion allowance forces the simplified path.
        Return Not (Country = "American" AndAlso Not StiffType.In("Flat Bar(s)", "Custom", "None") AndAlso (Not IsCorroded OrElse Not (CAValue > 0))) OrElse Not Module_AISC_Shapes.AiscShapes.SizeExists(Size)
    End Function
    Private Sub UpdateShapeProperties(ShapeProps As Module_StrucShapes.ShapeProperties)
        If StiffType.In("None", "Flat Bar(s)") Then Exit Sub
        If IsFlat() Then Exit Sub
        ' The listed names are excluded so that the user's selections (riser, country, shape,
        ' size, configuration and flat-bar inputs) survive. Only the remaining public instance
        ' properties are applied from ShapeProps to this instance.
        Extensions.GetFilteredProperties(ShapeProps, {"Riser", "RiserHt", "Country", "Shape", "Size", "Config", "FlatThk", "FlatDepth", "FlatQty", "FlatSpacing"}, Nothing, Nothing, BindingFlags.Instance Or BindingFlags.Public, True).Update(ShapeProps, Me)

    End Sub

    Public ReadOnly Property DimensionsButton As String
        Get
            ' The nested interpolation only appends the literal word, giving "<Size> Dimensions".
            Return $"{Size} {$"Dimensions"}"
        End Get
    End Property
    Private Sub DimensionsButtonClick()
        ' The dialog is built from RectangleCol(True), the stiffener broken into rectangles, not
        ' from StiffenerCustomCol.
        Dim c As New StiffenerCustomCol(False, RectangleCol(True))
        If WPFStiffenerCustom.Edit(c, "Structural Shape Dimensions", 500, 450, False) Then Validate()
    End Sub



#End Region

    Public Property CustomDescription As String
        Get
            Return _CustomDescription
        End Get
        Set(value As String)
            _CustomDescription = value
            Validate()

        End Set
    End Property


#Region " Custom "

    Public ReadOnly Property CustomButton As String
        Get
            Return StiffenerCustomCol.ButtonText
        End Get
    End Property
    Private Sub CustomButtonClick()
        ' Validate runs once more when the editor returns True and runs unconditionally on the
        ' next line, so it runs twice on accept and once on cancel.
        If WPFStiffenerCustom.Edit(StiffenerCustomCol, "Custom Stiffener", 500, 450, True) Then Validate()
        Validate()
    End Sub


    Public Property CustomShape As String
        Get
            Return _CustomShape
        End Get
        Set(value As String)
            _CustomShape = value.MustBeIn(CustomShapeList)
            Validate()

        End Set
    End Property
    ''' <summary>
    ''' A new array is returned on every read.
    ''' </summary>
    Public ReadOnly Property CustomShapeList As IEnumerable(Of String)
        Get
            Return {"FLAT", "ANGLE", "CHANNEL", "IBEAM", "TEE"}
        End Get
    End Property

#End Region
#Region " Material "

    Public Property Material As String
        Get
            Return _Material
        End Get
        Set(value As String)
            _Material = value.MustBeIn(MaterialList)
            Validate()
        End Set
    End Property
    Private ReadOnly Property MaterialProperties As MaterialPropertiesStruc
        Get
            Return MaterialPropertiesMaster.GetMaterial(Material)
        End Get
    End Property

    Public ReadOnly Property FyPsi As Double
        Get
            ' The table value at the current Fahrenheit temperature is scaled by 1000, e.g. 36
            ' becomes 36000 psi. EPsi below applies the same scaling to the modulus.
            Return MaterialProperties.PropertiesAtTemperature(Temperature.Fahrenheit.Value).YieldStress * 1000
        End Get
    End Property
    Public ReadOnly Property EPsi As Double
        Get
            Return MaterialProperties.PropertiesAtTemperature(Temperature.Fahrenheit.Value).ModulusOfElasticity * 1000
        End Get
    End Property
    Public ReadOnly Property MaterialList As IEnumerable(Of String)
        Get
            Return MaterialPropertiesMaster.List_All
        End Get
    End Property

#End Region
#Region " Flat Bar "


    Private ReadOnly Property FlatQtyValid As Boolean
        Get
            ' Validate checks bar quantity and spacing only when this is true, so vertical
            ' stiffeners skip those checks.
            Return StiffenerApplication.In("Stiffening Ring", "Breach Circumferential Stiffener")
        End Get
    End Property

#End Region

#Region " Temperature "


#End Region
#Region " CA "


#End Region


#Region " Elevations "


    Public ReadOnly Property ElevationsButtonText() As String
        Get
            Return Elevations.ElevationsButtonText
        End Get
    End Property
    Private Sub ElevationsButtonsClick()
        ' ShowUC is set before the editor opens so the elevations control is shown; Validate runs
        ' only if the editor returns True.
        Elevations.Elevations.ShowUC = True

        If WPFUserInputAndDG.Edit(Elevations, Elevations.Elevations, "Stiffener Elevations", 500, 450, True, "Parameters", "Description", "Value", "Units", True, True, True, True) Then
            Validate()
        End If

    End Sub
    Public Property ElevationsList As List(Of Double)
        Get
            Return Elevations.List_Elevations
        End Get
        Set(Value As List(Of Double))
            ' The setter replaces the list and refreshes only the button text. Errors such as a
            ' missing ring elevation are not recomputed until the next Validate.
            Elevations.List_Elevations = Value
            Me.RaisePropertyChanged("ElevationsButtonText")
        End Set
    End Property

#End Region
#Region " Shell Width Override "
    Public ReadOnly Property ShellWidthOverrideTT As String
        Get
            ' This tooltip text only explains the effective-width rules; nothing here computes
            ' them.
            Return ValretroFunctions.MultiLine("The stiffener itself has section properties that provide stiffness to the shell, but the fact that it is also welded to the cylindrical shell means that a portion of the cylindrical shell is part of the structural stiffener.  The software will automatically calculate the section properties using some 'Effective' width of shell unless the user has indicated that this width is going to be specified by the user manually.  When calculated automatically, it follows the code specified when criteria exists within the code.  The effective width is as follows:",
                                           "",
                                          $"CICIND 2010:   Effective width = {Html.Superscript("(D•t)", "0.5")} but cannot exceed stiffener area",
                                           $"Euro Standard: Effective width = {Html.Superscript("0.975•(0.5•D•t)", "0.5")} [EN 1993-1-6 Sec B3.1]",
                                           $"All Others:    Effective width = 16•t",
                                           "",
                                          "D = Stack Outer Diameter,   t = Stack Thickness",
                                           "",
                                           "These are the general calculations assuming that stiffening ring is not near the top or bottom of the cylinder, where half of the effective width is assumed to be above the ring and half below; however, when the ring is near the top or bottom of the cylinder, then the effective width can not be greater than the physical distance that is available either above or below the cylinder, and so the effective with is modified accordingly.  For example, if a stiffening ring is at the top of the stack and the effective width is 12 inches, then the effective width is modified to be 6 inches, since there is no shell above the ring and so we reduce the effective width to half of the calculated value.",
                                           "",
                                           "The effective width is only applicable when there are stiffening rings, it is not applicable when there are vertical stiffeners.")
        End Get
    End Property
    Public Property ShellWidth As Double
        Get
            Return _ShellWidth
        End Get
        Set(value As Double)
            ' Storing the override width revalidates.
            _ShellWidth = value
            Validate()
        End Set
    End Property
#End Region


#Region " Description "

    Public Overridable ReadOnly Property Description As String
        Get

            Select Case StiffType
                Case "Flat Bar(s)"
                    ' The quantity note appears only when there is more than one bar and the
                    ' spacing is positive. Example: A-36, 3 x 0.5, qty 2, spacing 3 gives " A-36
                    ' Flat Bar 3 X 0.5 (Qty = 2)"; the 0.#### format drops trailing zeros.
                    Return $" {Material} Flat Bar {FlatDepth.Inches.Value:0.####} X {FlatThk.Inches.Value:0.####}{If(FlatQty.Value > 1 And FlatSpacing.Inches > 0, $" (Qty = {FlatQty.Value})", "")}"
                Case "Custom"
                    ' Reading the description can change state: a "0" description is cleared
                    ' through the setter, which calls Validate.
                    If CustomDescription = "0" Then CustomDescription = ""
                    Return If(CustomDescription.IsBlank, $"{Material} Custom", $"{Material} {CustomDescription}")
                Case "Structural Shape"
                    Return $" {Material} {Country} Shape, {Config}: {Size}"
                Case Else
                    Return "None"
            End Select

        End Get
    End Property
    Private Sub StiffenerDescriptionClick()
        ' UseSummaryUI is switched off so that UserInput gives the editor the full entry list,
        ' then switched back on for the summary view.
        UseSummaryUI = False
        If WPFStiffener.Edit(Me, Nothing) Then Validate()
        UseSummaryUI = True
    End Sub


#End Region

#Region " UI "

    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput


        Get
            ' The summary form shows only the description and elevations entries; the full form
            ' lists every input, and each entry manages its own visibility.
            If UseSummaryUI Then Return New IEntry() {DescriptionUI, ElevationsButtonUI}
            Return {StiffTypeUI, CountryUI, ShapeUI, SizeUI, ConfigUI, DimensionsButtonUI,
                CustomDescriptionUI, CustomButtonUI, CustomShapeUI,
                FlatQty, FlatThk, FlatDepth, FlatSpacing,
                MaterialUI, Temperature, CA, IsInside, ShellWidthOverride, ShellWidthUI, ElevationsButtonUI}
        End Get
    End Property

    Public Overridable ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get

            Dim Out As New ClsOutput_Collection
            With Out
                .AddLineMulti("This allows for the definition of a stiffener using one of the following methods:")
                .AddBlank()
                .AddLineMulti("Flat Bar(s) - Using a single or multiple flat bars")
                .AddBlank()
                .AddLineMulti("Structural Shape - Selecting a structural shape stiffener from many of those in the database, and then indicate how it is to be configured in the specific application of the stiffener.")
                .AddBlank()
                .AddLineMulti($"Custom - The designer may create a custom stiffener comprised of rectangular shapes of any combination. This option requires that the designer understand what they are defining is realistic and feasible, the software just attempts to calculate properties based upon the data entered.")
                .AddBlank()
            End With

            ' The standard help is built from UserInput, so its entries follow the UseSummaryUI
            ' state at the time of the call.
            Return HelpBuilders.HelpBuilder.Standard(UserInput, "Stiffener", "Stiffener", "", "Stiffener Definition", Out, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property


    Public ReadOnly Property InputEcho(TOClevel As Integer, Optional IncludeSectionProperties As Boolean = False) As ClsOutput_Collection


        Get
            Dim echoEntries As New Entries

            ' Example: with prefix "Ring" and IncludeSectionProperties False, the heading is "Ring
            ' Specifications".
            Dim h1 As String = $"{TitlePrefix} {If(IncludeSectionProperties, "Section Properties", "Specifications")}"
            Dim stiffDesc As String = ""
            Dim Out As New ClsOutput_Collection
            With Out
                Select Case StiffType
                    Case "None"
                        stiffDesc = $"{h1}: No stiffener has been selected"
                    Case "Flat Bar(s)"
                        stiffDesc = $"{h1}: Flat Bar ({Material})"
                        echoEntries.Add({FlatDepth, FlatThk, FlatQty})
                        If FlatQty.Value > 1 Then echoEntries.Add(FlatSpacing)
                    Case "Structural Shape"
                        stiffDesc = $"{h1}: {Country} {Config}: {Size} ({Material})"
                    Case "Custom"

                        ' The custom case adds the custom collection's output directly and leaves
                        ' stiffDesc empty. Its header line therefore has no description text.
                        .Add(StiffenerCustomCol(TOClevel, $"{h1} {Material}"))
                End Select
                ' Temperature, CA, Fy and E are echoed for every type, including "None".
                echoEntries.Add({Temperature, CA, Fy, E})
                ' Shape only yields these names for structural shapes, so flat, custom and none
                ' never echo the dimension entries.
                If Shape.In("IBEAM", "CHANNEL", "TEE") Then echoEntries.AddRange({D, Bf, Tf, Tw})
                If IncludeSectionProperties Then echoEntries.Add(SectionPropertiesParameters)

                If echoEntries.Count > 0 Then .AddEntries2Col(echoEntries)
                .AddBlank()
            End With

            Dim h As New ClsOutput_Collection
            ' A TOClevel of -1 replaces the numbered header with a single blue description line.
            If TOClevel = -1 Then
                h.AddLine(stiffDesc, System.Windows.Media.Colors.Blue)
            Else
                h.AddHdr(TOClevel, h1, stiffDesc)
            End If
            h.Add(Out)

            Return h.[With]

        End Get
    End Property

    Private Function SectionPropertiesParameters() As Entries

        Dim Out = New Entries From {A, J, Ix, Iu, Iy, Iv, Sx, Zx, Sy, Zy, Rx, Xc, Ry, Yc}
        ' Rz is added only for angles.
        If Shape = "ANGLE" Then Out.Add(Rz)
        Return Out

    End Function

    Public Function SectionProperties(TOCLevel As Integer) As ClsOutput_Collection
        Dim Out As New ClsOutput_Collection
        With Out
            .AddHdr(TOCLevel, $"{TitlePrefix} Section Properties")
            .AddEntries2Col(SectionPropertiesParameters)
            .AddBlank()
        End With
        Return Out
    End Function

    Public Overrides Sub Validate()
        ' Setters call Validate, so the flag both prevents re-entry and makes nested setter calls
        ' during a run do nothing.
        If DisableValidation Then Exit Sub

        DisableValidation = True
        ClearErrorsAll()
        ' A stored _Shape of exactly "NONE" skips every check after the errors are cleared, and
        ' the flag is reset before leaving.
        If _Shape = "NONE" Then
            DisableValidation = False
            Exit Sub
        End If
        ' Section properties are recomputed as corroded on every run; this feeds UseSimplified
        ' with IsCorroded True.
        UpdateSectionProperties(True)

        ' The list checks apply only to structural shapes, but the change notifications are raised
        ' for every type so that bound fields refresh.
        If StiffType = "Structural Shape" Then _Country.MustBeIn(CountryList)
        RaisePropertyChanged(NameOf(Country))
        If StiffType = "Structural Shape" Then _Shape.MustBeIn(ShapeList)
        RaisePropertyChanged(NameOf(Shape))
        If StiffType = "Structural Shape" Then _SizeString.MustBeIn(SizeList)
        RaisePropertyChanged(NameOf(Size))


        If StiffType = "Structural Shape" Then _Config.MustBeIn(ConfigList)
        RaisePropertyChanged(NameOf(Config))


        ' Header is the grouping label passed to every AddError and GetErrors call below.
        Header = "Stiffener"

        Select Case StiffType

            Case "Flat Bar(s)"
                FlatDepth.Inches.ValueMeets(">", 0)
                FlatThk.Inches.ValueMeets(">", 0)
                If FlatQtyValid Then
                    FlatQty.All.ValueMeets(">", 0)
                    If FlatQty.Value > 1 Then
                        ' The spacing must exceed the bar thickness, e.g. with 0.5 in bars a 0.5
                        ' in spacing fails and 0.75 in passes.
                        FlatSpacing.Inches.ValueMeets(">", FlatThk.Inches)
                    End If
                End If
            Case Else
        End Select

        If Not StiffType.In("None") Then
            If StiffenerApplication.In("Stiffening Ring") Then
                ' A stiffening ring with any type other than "None" needs at least one elevation.
                If Elevations.Elevations.Count = 0 Then AddError(NameOf(ElevationsButtonText), "Must enter at least one elevation.", Header)
            End If
        End If


        If CAValue > 0 Then
            ' An error is added for each rectangle with a non-positive width or height, so several
            ' pieces can produce repeated messages.
            For Each c2 In RectangleCol(True)
                If c2.Dx <= 0 Or c2.Dy <= 0 Then AddError(NameOf(CAValue), $"It appears that the corrosion allowance may be too great, at least one section of stiffener has no thickness", Header)
            Next
        End If
        Select Case StiffType
            Case "Custom"
                If StiffenerCustomCol.Count = 0 Then AddError(NameOf(CustomButton), $"No custom stiffener has been entered", Header)
        End Select

        ' Errors inside the custom collection are reported under the CustomButton entry.
        GetErrors(StiffenerCustomCol, NameOf(CustomButton), Header, True)

        RaisePropertyChanged(NameOf(StiffType))
        RaisePropertyChanged(NameOf(Description))
        RaisePropertyChanged(NameOf(ElevationsButtonText))
        RaisePropertyChanged(NameOf(CustomButton))
        RaisePropertyChanged(NameOf(DimensionsButton))

        ' After all properties are refreshed, the model-updated event fires, and the flag is
        ' cleared last so that handlers of these events cannot start a nested run.
        IEntryHelper.RaisePropertyChangedAll(Me)
        RaiseModelUpdated()
        DisableValidation = False
    End Sub


#End Region

    ''' <summary>
    ''' Each key is the prefix plus a fixed name, e.g. prefix "Ring1_" gives "Ring1_StiffType", so
    ''' several stiffeners can share one file. The third argument or the number is the fallback
    ''' value.
    ''' </summary>
    Public Overrides Sub FileIO(prefix As String)

        LineIO($"{prefix}Number", Number, 0)
        ' StiffType, CustomShape, Material and the other setter-backed properties go through their
        ' setters, so each one runs Validate unless a run is in progress.
        LineIO($"{prefix}StiffType", StiffType, "None")
        LineIO($"{prefix}CustomDescription", CustomDescription, "")
        LineIO($"{prefix}CustomShape", CustomShape, "Flat Bar(s)")

        LineIO($"{prefix}Country", Country, "American")
        ' Shape, Size and Config are passed through their public properties, whose getters return
        ' derived text for non-structural types.
        LineIO($"{prefix}Shape", Shape, "FLAT")
        LineIO($"{prefix}Size", Size, "")
        LineIO($"{prefix}Config", Config, "Not Applicable")
        LineIO($"{prefix}Material", Material, "A-36")
        Temperature.Fahrenheit.LineIO($"{prefix}Temperature", 70)
        CA.Inches.LineIO($"{prefix}CorrosionAllowance", 0)
        ' Fy and E are persisted as stored entries with their own fallbacks, separate from the
        ' FyPsi and EPsi values computed from the material table.
        Fy.PSI.LineIO($"{prefix}Fy", 36000)
        E.PSI.LineIO($"{prefix}E", 29300000)

        FlatDepth.Inches.LineIO($"{prefix}Flat_Depth", 3)
        FlatThk.Inches.LineIO($"{prefix}Flat_Thk", 1 / 2)
        FlatQty.All.LineIO($"{prefix}Flat_Qty", 1)
        FlatSpacing.Inches.LineIO($"{prefix}Flat_Spacing", 6)

        ShellWidthOverride.All.LineIO($"{prefix}Shell_Width_Override", False)
        IsInside.All.LineIO($"{prefix}InsideOfTheStack", False)
        LineIO($"{prefix}Shell_Width_Override_Value", ShellWidth, 0)

        ' The elevations list is handled directly, without the ElevationsList setter, so no
        ' button-text notification is raised here.
        ListIO($"{prefix}Elevations", Elevations.List_Elevations)

        ' The custom rectangles use the same prefix so that they stay tied to this stiffener.
        StiffenerCustomCol.FileIO(prefix)

    End Sub

End Class

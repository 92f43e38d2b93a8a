' Holds the roof geometry shared by enclosed roof types: eave height, ridge height, pitch and
' slope, plus separate -Y and +Y values for custom roofs. The setters for Pitch, SlopeValue, Eht,
' RHt and the per-side slope and eave values feed each other through RHtCalc, SlopeCalc, PitchCalc
' and SlopeUpdate, and they write backing fields directly so that dependent setters are not
' re-entered. When IsCustomRoofVal is set, the single symmetric slope gives way to two side slopes
' that are derived from one shared ridge height and each side's eave height. Eht is kept in feet,
' while EHtNegYVal and EHtPosYVal are kept in inches.
Imports ZalsaDex
Imports ZalsaDex.General
Imports System.Windows
Imports System.Math
Imports ZalsaFen.MainMenuGlobal

<Serializable>
Partial Public MustInherit Class EnclosedRoofTypeBase
    Inherits RoofTypeBase
    Implements IRoofTypeBase
    Implements IUserInput

#Region "General Properties"
    Public MustOverride ReadOnly Property UIEntries As IEnumerable(Of IEntry) Implements IUserInput.UserInput
    Public MustOverride ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
    Protected _KeyDiagram As String
    ''' <summary>
    ''' Builds a new BitmapImage from the _KeyDiagram URI on every read, and returns Nothing when
    ''' that string is blank.
    ''' </summary>
    Public ReadOnly Property KeyDiagram As Windows.Media.ImageSource Implements IRoofTypeBase.KeyDiagram
        Get
            If Not IsBlank(_KeyDiagram) Then
                Return New Windows.Media.Imaging.BitmapImage(New Uri(_KeyDiagram))
            End If
            Return Nothing
        End Get
    End Property
    Public Property RoofTypeName As String Implements IRoofTypeBase.RoofTypeName
    ''' <summary>
    ''' Writes a header, then a two-column row pairing the roof type with the building's enclosure
    ''' classification, then the rows from InputEchoBuilder.Standard, then a blank line.
    ''' </summary>
    Public Function InputEcho() As ClsOutput_Collection Implements IRoofTypeBase.InputEcho
        Dim _Output As New ClsOutput_Collection
        _Output.AddHdr(0, "Building", "Building:")
        _Output.AddParamDescVal2Col("Roof", "Roof Type", RoofTypeName, PublicUnits.Unit.String, "Encl", "Enclosure Classification", ASCE.Standard.Building.BuildingType, PublicUnits.Unit.String)
        _Output.Add(InputEchoBuilder.Standard(Me))
        _Output.AddBlank()
        Return _Output
    End Function
    ''' <summary>
    ''' Records which input last drove the geometry; the Pitch, SlopeValue and RHt setters set it to
    ''' "Pitch", "Slope" and "Ridge" respectively.
    ''' </summary>
    Public Property RE As String
#End Region

#Region "Roof Width, Length and Pitch"

    Public Property L_Var As String Implements IRoofTypeBase.L_Var
    Public Property W_Var As String Implements IRoofTypeBase.W_Var
    Protected _Pitch As Double
    ''' <summary>
    ''' Converts the pitch to degrees. On a symmetric roof it also rebuilds the ridge height from
    ''' the eave height and WNegY. On a custom roof with no stored ridge offset, it instead
    ''' recomputes both side slopes from the existing ridge.
    ''' </summary>
    Public Overridable Property Pitch As Double
        Get
            Return _Pitch
        End Get
        Set(value As Double)
            RE = "Pitch"
            _Pitch = value
            _SlopeValue = PitchToDeg(value)
            If Me.IsNotCustomRoof Then
                _RHt = RHtCalc(_Eht, _SlopeValue, Me.WNegY)
            End If
            If Me.IsCustomRoof AndAlso _Roff.IsZero() Then
                SlopeUpdate()
            End If
            ' Skipping validation still leaves the geometry fields updated above; only Validate
            ' and RefreshCC are bypassed.
            If DisableValidation Then Exit Property
            Validate()
            RefreshCC()
        End Set
    End Property
    ''' <summary>
    ''' Indicates if the <see cref="Pitch">Pitch</see> entry should be visible on the InputPage.
    ''' </summary>
    ''' <remarks>Can be overridden by any sub class that wants to make the property conditionally visible.</remarks>
    Public Overridable Function PitchVisible() As Boolean
        Return IsNotCustomRoof()
    End Function
    Public Property PitchUI As UIEntry
    Public Property Slope_Validation As Boolean
    Protected _SlopeValue As Double
    Public Overridable Property SlopeValue As Double Implements IRoofTypeBase.SlopeValue
        Get
            ' NaN acts as a "not yet computed" marker, so the first read derives the slope from
            ' the eave height, the ridge height and the run.
            If Double.IsNaN(_SlopeValue) Then
                SlopeUpdate()
            End If
            Return _SlopeValue
        End Get
        Set(value As Double)
            ' Holds the eave height fixed and moves the ridge to match the new angle, back-derives
            ' the pitch, and then raises change notifications so the UI refreshes the dependent
            ' entries.
            RE = "Slope"
            _SlopeValue = value
            _RHt = RHtCalc(_Eht, _SlopeValue, Me.WNegY())
            _Pitch = DegToPitch(value)
            RaisePropertyChanged("W")
            RaisePropertyChanged("RHt")
            RaisePropertyChanged("Pitch")
            Me.RaisePropertyChangedAll()
            If DisableValidation Then Exit Property
            Validate()
            RefreshCC()
        End Set
    End Property
    Public Property WidthSlopeTypeSelected As Integer
    ''' <summary>
    ''' Horizontal run used for the slope. Type 3 uses the fraction (W - F_W)·0.5/W of the width;
    ''' every other type uses half. Soffit widths on both sides are added. For example, W=40, F_W=20
    ''' and type 3 give 0.25, and with 2 ft soffits each side the run is 44·0.25 = 11 ft; any other
    ''' type gives 22 ft.
    ''' </summary>
    Protected Overridable ReadOnly Property WidthSlope As Double
        Get
            Dim _CF As Object
            Select Case WidthSlopeTypeSelected
                Case Is = 3
                    _CF = (W.Feet - F_W.Feet) * 0.5 / W.Feet
                Case Else
                    _CF = 0.5
            End Select
            Dim _WOHPosY = If(Overhangs?.PosY?.OverhangType = "Soffit", Overhangs.PosY.Width, 0.0)
            Dim _WOHNegY = If(Overhangs?.NegY?.OverhangType = "Soffit", Overhangs.NegY.Width, 0.0)
            Return (W.Feet + _WOHPosY + _WOHNegY) * _CF
        End Get
    End Property
    Public Overridable Function SlopeVisible() As Boolean
        Return IsNotCustomRoof()
    End Function
    Public Property Slope As Units.Angular Implements IRoofTypeBase.Slope
    Public Function SlopeCC() As Units.Angular Implements IRoofTypeBase.SlopeCC
        Dim _SlopeCC As Units.Angular
        If IsCustomRoof() Then
            ' If ASCE or CCSettings is Nothing, the null-conditional yields Nothing and the Case
            ' Else path returns the overall Slope.
            Select Case ASCE?.CCSettings?.CCLocation
                Case Is = "Roof -Y"
                    _SlopeCC = SlopeNegY
                Case Is = "Roof +Y"
                    _SlopeCC = SlopePosY
                Case Else
                    _SlopeCC = Slope
            End Select
        Else
            _SlopeCC = Slope
        End If
        Return _SlopeCC
    End Function
    Public Property EHt_Validation As Boolean
    Protected _Eht As Double
    Public Overridable Property Eht As Double Implements IRoofTypeBase.Eht
        Get
            ' A custom roof derives its eave height from the higher of the two side eave heights,
            ' converted from inches to feet; for example, 120 in and 144 in give 12 ft.
            If IsCustomRoof() Then
                _Eht = {EHtPosYVal, EHtNegYVal}.Max / 12
            End If
            Return _Eht
        End Get
        Set(value As Double)
            _Eht = value
            Me.SlopeUpdate()
            ' Assigning Pitch runs the full Pitch setter, which recalculates the ridge on a
            ' symmetric roof and validates, unless validation is disabled.
            Pitch = PitchCalc(_Eht, Me.WNegY)
            Validate()
        End Set
    End Property
    Protected ToolTipEHt As Object
    Public Overridable Property EhtUI As UIEntry
#End Region

#Region "(1.0-2.0) Custom Roof Toggle"

    Private ReadOnly Property BetaWarning As String
        Get
            Return " This feature is in Beta testing and should be used with caution. Once testing is complete it will become a feature that is available only in the 'Ultimate' version of ZalsaFen."
        End Get
    End Property
    Private _IsCustomRoofVal As Boolean
    Public Property IsCustomRoofVal As Boolean
        Get
            Return Me._IsCustomRoofVal
        End Get
        Set(value As Boolean)
            Me._IsCustomRoofVal = value

            ' If customRoof flag is disabled and the overhang configuration is set to "Custom" then change it to "All Same"
            If Me._IsCustomRoofVal = False And Me.Overhangs.Configuration = "Custom" Then Me.Overhangs.Configuration = "All Same"

            ' Turning custom mode on splits the current ridge into two side slopes, using each
            ' side's eave height and run.
            If Me._IsCustomRoofVal = True Then Me.SlopeUpdate()
            Me.Validate()
        End Set
    End Property
    Public Function IsCustomOverhangVisible() As Boolean Implements IRoofTypeBase.IsCustomOverhangVisible
        ' True only for Gabled, Flat and Monoslope roofs, and only while the global custom-roof
        ' flag is set.
        Return Me.RoofTypeName.In({"Gabled", "Flat", "Monoslope"}) AndAlso ZalsaDex.Flags.Wind.CustomRoof
    End Function
    Protected Overridable ReadOnly Property IsCustomRoofToolTip As String
        Get
            Return $"If the roof is custom then check this box. A custom roof is one that is not symmetrical about the X and Y axis.  This could consist of the overhangs being different on each side or their being multiple slopes on the roofs.{vbCrLf}{vbCrLf}This Feature only available in the ZalsaFen Ultimate Version and only applicable to Gabled, Monoslope and Flat roofs."
        End Get
    End Property
    Public Property IsCustomRoofUnits As Units.Boolean Implements IRoofTypeBase.IsCustomRoofUnits
    Public Overridable Function IsCustomRoof() As Boolean Implements IRoofTypeBase.IsCustomRoof
        Return Me.IsCustomRoofVal
    End Function
    Protected Function IsNotCustomRoof() As Boolean
        Return Not IsCustomRoof()
    End Function

#End Region

#Region "(1.0-3.3) Slope Calcs "
    Protected ReadOnly Property WNegY As Double
        Get
            ' On a gabled roof the -Y run is half the width, plus the ridge offset, plus the -Y
            ' soffit. WPosY subtracts the offset instead, so a positive offset moves the ridge
            ' toward +Y. For example, W=30, an offset of 2 and 1 ft soffits give WNegY 18 and
            ' WPosY 14.
            If IsGabled Then
                Return W.Feet / 2 + RidgeOffset.Feet + If(Overhangs?.NegY?.WidthSoffit, 0.0)
            Else
                Return WidthSlope
            End If
        End Get
    End Property
    Private ReadOnly Property WPosY As Double
        Get
            Return W.Feet / 2 - RidgeOffset.Feet + If(Overhangs?.PosY?.WidthSoffit, 0.0)
        End Get
    End Property
    Private _slopePosYVal As Double
    Public Property SlopePosYVal As Double
        Get
            ' On a symmetric roof, both side slopes mirror the single slope value.
            If IsNotCustomRoof() Then _slopePosYVal = _SlopeValue
            Return _slopePosYVal
        End Get
        Set(value As Double)
            _slopePosYVal = value
            ' Keeps the +Y eave height fixed and moves the ridge to fit the new angle.
            ' SlopeUpdate(True, False) then recomputes only the -Y slope, so the value just set is
            ' not overwritten.
            _RHt = RHtCalc(_EHtPosY.Feet, value, WPosY)
            SlopeUpdate(True, False)
        End Set
    End Property
    ''' <summary>
    ''' Calculates the custom roof slope angle for any custom roof configuration
    ''' </summary>
    Protected Overridable Function SlopeCalc(EaveHt As Double, SlopeWidth As Double) As Double
        ' Angle in degrees of rise (ridge minus eave) over run. For example, ridge 20, eave 12 and
        ' run 8 give atan(1) = 45°. A zero run makes the Double division infinite (90°), or NaN
        ' when the rise is also zero.
        Return Atan((_RHt - EaveHt) / SlopeWidth).ToDegrees
    End Function
    ''' <summary>
    ''' Calculates the custom roof pitch for any custom roof configuration
    ''' </summary>
    Protected Overridable Function PitchCalc(EaveHt As Double, slopeWidth As Double) As Double
        Return DegToPitch(SlopeCalc(EaveHt, slopeWidth))
    End Function
    ''' <summary>
    ''' Inverse of the setters: it keeps the ridge height and derives the slopes. A symmetric roof
    ''' recomputes its one slope and pitch from _Eht and WidthSlope, while a custom roof recomputes
    ''' the sides chosen by the flags.
    ''' </summary>
    Protected Overridable Sub SlopeUpdate(Optional NegY As Boolean = True, Optional PosY As Boolean = True)
        If IsNotCustomRoof() Then
            _SlopeValue = SlopeCalc(_Eht, WidthSlope)
            _Pitch = DegToPitch(_SlopeValue)
            Exit Sub
        End If

        If NegY Then _slopeNegYVal = SlopeCalc(EHtNegY.Feet, WNegY)
        If PosY Then _slopePosYVal = SlopeCalc(EHtPosY.Feet, WPosY)
    End Sub
    Private Sub W_BaseOverrideSet(x As EnclosedRoofTypeBase, Value As Double)
        ' Changes the width while keeping the ridge height, so the slopes are recomputed to fit
        ' the new run.
        W.NativeValue = Value
        SlopeUpdate()
    End Sub
    Public Property SlopePosY As Units.Angular
    Public Property PitchPosY As Units.Angular

    Private _slopeNegYVal As Double
    Public Property SlopeNegYVal As Double
        Get
            If IsNotCustomRoof() Then _slopeNegYVal = _SlopeValue
            Return _slopeNegYVal
        End Get
        Set(value As Double)
            _slopeNegYVal = value
            ' Mirror of SlopePosYVal: it moves the ridge using the -Y eave height and run, then
            ' recomputes only the +Y slope.
            _RHt = RHtCalc(EHtNegY.Feet, value, Me.WNegY())
            SlopeUpdate(False) ' Update the +Y slope only.
        End Set
    End Property

    Public Property SlopeNegY As Units.Angular
    Public Property PitchNegY As Units.Angular
    Private ReadOnly Property IsGabled As Boolean
        Get
            Return RoofTypeName.In({"Gabled"})
        End Get
    End Property
    Private _Roff As Double
    Public Property Roff As Double
        Get
            ' Reported as zero on a symmetric roof, but the stored value is kept, so it returns if
            ' custom mode is turned back on.
            If Me.IsNotCustomRoof Then Return 0
            Return Me._Roff
        End Get
        Set(value As Double)
            Me._Roff = value
            SlopeUpdate()
        End Set
    End Property
    Public Property RidgeOffset As Units.Length Implements IRoofTypeBase.RidgeOffset

#Region "EaveHt - Eave Height"
    Protected _EHtNegYVal As Double
    Public Overridable Property EHtNegYVal As Double
        Get
            ' Stored in inches. On a symmetric roof it is re-synced from the feet-based Eht on
            ' every read.
            If Me.IsNotCustomRoof Then _EHtNegYVal = _Eht * 12
            Return _EHtNegYVal
        End Get
        Set(value As Double)
            _EHtNegYVal = value
            ' In custom mode, Eht reads the maximum of both side eave heights, so the new value
            ' takes part in the pitch calculation.
            Pitch = PitchCalc(Eht, WNegY) ' Calculate and update based on new EhtNegYVal
            SlopeUpdate() ' Update both slope values
        End Set
    End Property
    Public Property EHtNegY As Units.Length
    Protected _EHtPosYVal As Double
    Public Overridable Property EHtPosYVal As Double
        Get
            If Me.IsNotCustomRoof Then _EHtPosYVal = _Eht * 12
            Return _EHtPosYVal
        End Get
        Set(value As Double)
            _EHtPosYVal = value
            ' Unlike the -Y setter, this setter only recomputes the slopes; the ridge height and
            ' pitch are left unchanged.
            SlopeUpdate()
        End Set
    End Property
    Private Function EHtCalc(RoofSlope As Double, Width As Double)
        ' Inverse of RHtCalc: eave = ridge - run·tan(slope). For example, ridge 20, run 10 and 45°
        ' give 10.
        Return _RHt - Width * Tan(RoofSlope * PI / 180)
    End Function
    Public Property EHtPosY As Units.Length
#End Region

#Region "RHt - Ridge Height"
    Public Property RHt_Validation As Boolean
    Protected _RHt As Double
    Public Overridable Property RHt As Double Implements IRoofTypeBase.RHt
        Get
            Return _RHt
        End Get
        Set(value As Double)
            RE = "Ridge"
            _RHt = value
            ' On a symmetric roof, the Pitch setter rebuilds _RHt from the pitch just derived from
            ' this ridge, so the stored ridge comes back to the value assigned, up to rounding.
            Pitch = PitchCalc(Eht, WNegY)
            SlopeUpdate()
            Validate()
            RefreshCC()
        End Set
    End Property
    Protected Overridable Function RHtCalc(EaveHt As Double, SlopeDeg As Double, SlopeWidth As Double) As Double
        ' Ridge = eave + run·tan(slope), with the slope given in degrees; SlopeCalc is its
        ' inverse.
        Return EaveHt + SlopeWidth * ValretroFunctions.Tan(SlopeDeg, True)
    End Function
    Public Property RHtUI As UIEntry
#End Region
#End Region

#Region "Roof Dimensions W & L"

    Public Property F_W_Validate As Boolean
    Public Property F_W As Units.Length
    Public Property W_Validation As Boolean
    Public Overridable Property W As Units.Length Implements IRoofTypeBase.W

#Region "Multi Gabled Wmodule & Nmodule"
    ''' <summary>
    ''' Width of the module
    ''' </summary>
    Public Property Wmodule As Units.Length Implements IRoofTypeBase.Wmodule
    ''' <summary>
    ''' Is the roof a Multi Gabled or Sawtooth Roof
    ''' </summary>
    Public ReadOnly Property IsMulti As Boolean
        Get
            ' True for MultiGabled and Sawtooth roofs, the types whose width is split into Nmodule
            ' modules of width Wmodule.
            Return RoofTypeName.In({"MultiGabled", "Sawtooth"})
        End Get
    End Property
    ''' <summary>
    ''' Number of modules
    ''' </summary>
    Public Property Nmodule As Units.Integer Implements IRoofTypeBase.Nmodule

#End Region
    Public Property L_Validation As Boolean
    Public Overridable Property L As Units.Length Implements IRoofTypeBase.L

#End Region

#Region "Overhang, Panel and Parapet Properties"

    Public MustOverride Function Panels() As ClsPanel_Collection Implements IRoofTypeBase.Panels

    Public Function OHPanels() As ClsPanel_Collection Implements IRoofTypeBase.OHPanels
        Dim _Panels = Panels()
        ' Passes a missing panel collection through as Nothing; otherwise it keeps only the panels
        ' whose layer type is "Overhang".
        If _Panels Is Nothing Then Return Nothing
        Return _Panels.Filtered(Function(x As ClsPanel) x.LayerType = "Overhang")
    End Function

#End Region

#Region "Roof Area, EaveHeights and RidgeHeights"

#Region "RoofArea"

    Public ReadOnly Property RoofArea As Units.Area Implements IRoofTypeBase.RoofArea
        Get
            ' A manual override returns a new area built from the entered square-foot value.
            ' Otherwise the area is copied from the panels' roof area, so a new object is returned
            ' on each read.
            If RAover = True Then
                Return New Units.Area(Me, Html.Subscript("A", "roof"), "Roof Area") With {.SetDefaultValue = Units.Area.From.SquareFeet(_RAman)}
            End If
            Dim _A As Units.Area = Panels().Roof_Area.CopyTo(Me, "RoofArea")
            Return _A
        End Get
    End Property

#End Region
#End Region

End Class

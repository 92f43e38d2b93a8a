' Holds the shared inputs and geometry for a roof with no walls: plan size, slope or pitch, one
' entered height from which the other two are derived, an optional grid of supporting columns and
' an optional fascia. Each input has a UI entry object bound to it by property name, and UserInput
' lists those entries in display order, which also drives Help. Setters store the value and call
' Validate, which checks ranges, raises change notices for the derived heights and redraws the 3D
' view and diagram. FileIO writes fields directly, bypassing the setters. Subclasses supply Panels
' and may override slope, column height and dimensions.
Imports ZalsaDex.Units
Imports ZalsaDex
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry
Imports System.Windows.Media
Imports System.Windows
Imports ZalsaFen.EnclosedRoofDelegate
Imports System.Windows.Media.Imaging
Imports ZalsaDex.HelpBuilders
Imports ZalsaDex.General
Imports System.Diagnostics.CodeAnalysis

<Serializable>
Partial Public MustInherit Class OpenRoofTypeBase
    Inherits RoofTypeBase
    Implements IUserInput
    Implements IRoofTypeBase
    Implements IRoofTypeOpen
#Region "Roof Type Name"
    ''' <summary>
    ''' Path or URI text for the key diagram image; when blank, KeyDiagram returns Nothing instead
    ''' of an image.
    ''' </summary>
    Protected _KeyDiagram As String
    ''' <summary>
    ''' Builds a new BitmapImage from the stored URI on every read, so callers get a fresh image
    ''' object each time.
    ''' </summary>
    Public ReadOnly Property KeyDiagram() As ImageSource Implements IRoofTypeBase.KeyDiagram
        Get
            If Not IsBlank(_KeyDiagram) Then Return New BitmapImage(New Uri(_KeyDiagram))
            Return Nothing
        End Get
    End Property
    Public Property RoofTypeName As String Implements IRoofTypeBase.RoofTypeName
    ''' <summary>
    ''' Shown by name only; the visibility function always returns False, so this entry is hidden
    ''' from the user.
    ''' </summary>
    Public Property RoofTypeNameUI As New UIString(Me, NameOf(RoofTypeName), "Roof", "Roof Type", NameOf(RoofTypeNameUI)) _
        With {.Description = "Roof Type", .SetVisibility = Function(x As OpenRoofTypeBase) False}
#End Region
#Region "Height Entries"
    ''' <summary>
    ''' The three ways a height can be entered; the first item is the fallback used by the HtEntry
    ''' setter.
    ''' </summary>
    Private _HtEntryList As IEnumerable(Of String) = {"Lowest", "Mean", "Highest"}
    Public ReadOnly Property HtEntryList() As IEnumerable(Of String)
        Get
            Return _HtEntryList
        End Get
    End Property
    ''' <summary>
    ''' Selects which of H, RHt and Eht is the user's input. The other two are recomputed from it in
    ''' their getters, and the UI enables only the matching entry.
    ''' </summary>
    Public Property HtEntry() As String
        Get
            Return _HtEntry
        End Get
        Set(ByVal value As String)
            ' Any text not in the list, such as a misspelling, becomes "Lowest" rather than being
            ' kept.
            If Not value.In(HtEntryList) Then value = HtEntryList(0)
            _HtEntry = value
            Validate()
        End Set
    End Property
    Private _HtEntry As String
    Public Property HtEntryUI As New UIDropDown(Me, NameOf(HtEntry), "HtEnt", "Select the height that will be entered for the roof, either entering the highest height, mean height or the lowest height of the roof.  For example, for a pitched roof the highest point would be the ridge and the lowest point would be at the bottom of the sloped side of the roof.  The mean would be the average of the highest and lowest points, or Mean = 0.5 * (Highest + Lowest).", NameOf(HtEntryUI)) _
        With {.Description = "Height Entry Type", .BindItemSource = NameOf(HtEntryList), .Col0Color = Brushes.LightCoral}
    ''' <summary>
    ''' Mean height. For "Mean" it returns the stored value. For the other two choices it is rebuilt
    ''' from the entered height and stored again. The rise from eave to mean is
    ''' tan(slope)·L/WidthSlopeFac. For example, Eht = 10 ft, slope 45°, L = 20 ft and WidthSlopeFac
    ''' = 2 give H = 10 + 1·20/2 = 20 ft.
    ''' </summary>
    Private Property H() As Double Implements IRoofTypeOpen.Ht
        Get
            Select Case HtEntry
                Case "Lowest"
                    ' Lowest entered: mean is one rise above the eave.
                    _H = _Eht + Math.Tan(DegToRad(SlopeValue)) * L.Feet / WidthSlopeFac
                Case "Highest"
                    ' Highest entered: mean is one rise below the ridge.
                    _H = _RHt - Math.Tan(DegToRad(SlopeValue)) * L.Feet / WidthSlopeFac
            End Select
            Return _H
        End Get
        Set(ByVal value As Double)
            _H = value
            Validate()
        End Set
    End Property
    Private _H As Double = 20
    ''' <summary>
    ''' Adds the mean height to the optional output report before returning it; with no collection
    ''' passed, it only returns the value.
    ''' </summary>
    Public Function Ht(Optional Output As ClsOutput_Collection = Nothing) As Double Implements IRoofTypeBase.Ht
        Output?.Add("h", "Mean Roof Height", H, "ENGLISH", PublicUnits.Unit.Length.Ft_m_3places)
        Return H
    End Function
    ''' <summary>
    ''' Bound to the private H property by name; the entry is editable only when the height entry
    ''' type is "Mean".
    ''' </summary>
    Public Property HUI As New UIEntry(Me, NameOf(H), PublicConst.UITypes.TextBox, Unit.Length.Ft_m_3places, "H", "Mean Roof Height from Grade to Mid-Elevation of Roof", NameOf(HUI)) _
        With {.Col0Color = Brushes.LightCoral, .Description = "Mean Roof Height", .SetEnable = Function(x As OpenRoofTypeBase) x.HtEntry = "Mean"}

    ''' <summary>
    ''' Builds a length whose value is read on demand from Ht() plus the base distance. The sum is
    ''' in feet and is multiplied by 12 because the base value is in inches. For example, Ht = 20 ft
    ''' and a base distance of 2 ft give 264 in.
    ''' </summary>
    Public Function HtAboveGrade() As Units.Length Implements IRoofTypeBase.HtAboveGrade
        Dim Name As String = $"Mean Roof Height Above Grade: Ht+{ASCE.Settings.Base_Dist}"
        Dim retval As New Units.Length(Me, Html.Subscript("h", "grade"), Name,,, NameOf(HtAboveGrade)) With {.BaseOverrideGet = Function(x As OpenRoofTypeBase) (x.Ht() + GlobalVars.RefElevs.Base_Dist) * 12.0, .SetDefaultFeetMeters = True}
        Return retval
    End Function
    ''' <summary>
    ''' Divisor that turns the width L into the horizontal run used for the rise in H, RHt and Eht;
    ''' 2 puts the high point at mid-width.
    ''' </summary>
    Public Property WidthSlopeFac As Double
    ''' <summary>
    ''' Ridge height. With "Highest" chosen, the stored entry is returned unchanged. With "Lowest",
    ''' it is the eave plus two rises. Otherwise it is the mean plus one rise. Continuing the
    ''' example (Eht 10, rise 10), RHt = 30 ft.
    ''' </summary>
    Public Property RHt() As Double Implements IRoofTypeBase.RHt
        Get
            Select Case HtEntry
                Case "Lowest"
                    _RHt = _Eht + 2 * Math.Tan(DegToRad(SlopeValue)) * L.Feet / WidthSlopeFac
                Case "Highest"
                Case Else
                    _RHt = _H + Math.Tan(DegToRad(SlopeValue)) * L.Feet / WidthSlopeFac
            End Select
            Return _RHt
        End Get
        Set(ByVal Value As Double)
            _RHt = Value
            Validate()
        End Set
    End Property
    Private _RHt As Double
    Public Property RHtUI As New UIEntry(Me, NameOf(RHt), PublicConst.UITypes.TextBox, Unit.Length.Ft_m_3places, "RHt", "Highest height of the roof.", NameOf(RHtUI)) _
        With {.Description = "Roof Highest Height", .SetEnable = Function(x As OpenRoofTypeBase) x.HtEntry = "Highest", .Col0Color = Brushes.LightCoral}

    ''' <summary>
    ''' Eave height, derived in the same way as RHt. "Lowest" keeps the entered value. "Highest"
    ''' subtracts two rises from the ridge, and "Mean" subtracts one rise from H.
    ''' </summary>
    Public Property Eht As Double Implements IRoofTypeBase.Eht
        Get

            Select Case HtEntry
                Case "Lowest"
                Case "Highest"
                    _Eht = _RHt - 2 * Math.Tan(DegToRad(SlopeValue)) * L.Feet / WidthSlopeFac
                Case Else
                    _Eht = _H - Math.Tan(DegToRad(SlopeValue)) * L.Feet / WidthSlopeFac
            End Select
            Return _Eht
        End Get
        Set(ByVal Value As Double)
            _Eht = Value
            Validate()
        End Set
    End Property
    Private _Eht As Double
    ''' <summary>
    ''' Binds by the literal name "EHt" rather than NameOf, and is editable only when "Lowest" is
    ''' the chosen entry type.
    ''' </summary>
    Public Property EHtUI As New UIEntry(Me, "EHt", PublicConst.UITypes.TextBox, Unit.Length.Ft_m_3places, "EHt", "Lowest height of the roof.", NameOf(EHtUI)) _
        With {.Description = "Lowest height of Roof", .SetEnable = Function(x As OpenRoofTypeBase) x.HtEntry = "Lowest", .Col0Color = Brushes.LightCoral}

#End Region
#Region "X and Y Dimension"
    ''' <summary>
    ''' Plan width across the ridge, in the same direction as the slope; it feeds the rise formula,
    ''' the column grid's Y extent and B in the dimension drawing.
    ''' </summary>
    Public Property L As New Units.Length(Me, "L", "Width Normal to Ridge", "Width of the building perpendicular to the ridge of the building.", PublicConst.Sign.Positive, NameOf(L)) _
        With {.Col0Color = Brushes.LightCyan, .SetDefaultFeetMeters = True} Implements IRoofTypeOpen.L, IRoofTypeBase.L
    ''' <summary>
    ''' Always returns a new empty length, and assignments are discarded, so this roof type reports
    ''' no ridge offset.
    ''' </summary>
    Public Property RidgeOffset As Units.Length Implements IRoofTypeBase.RidgeOffset
        Get
            Return New Units.Length
        End Get
        Set(Value As Units.Length)
        End Set
    End Property
    Public Property IsCustomRoofUnits As Units.Boolean Implements IRoofTypeBase.IsCustomRoofUnits

    Public Function IsCustomRoof() As Boolean Implements IRoofTypeBase.IsCustomRoof
        Return False
    End Function
    Public Function IsCustomOverhangVisible() As Boolean Implements IRoofTypeBase.IsCustomOverhangVisible
        Return False
    End Function
    ''' <summary>
    ''' Plan length along the ridge; it sets the column grid's X extent and Length_Of_Ridge.
    ''' </summary>
    Public Property D As New Units.Length(Me, "D", "Length Along Ridge", "Length of the roof along the ridge of the building.", PublicConst.Sign.Positive, NameOf(D)) _
        With {.Col0Color = Brushes.LightCyan, .SetDefaultFeetMeters = True} Implements IRoofTypeOpen.D
    ''' <summary>
    ''' Labels used in the dimension drawing: the along-ridge length shows as "D" and the
    ''' cross-ridge width as "L".
    ''' </summary>
    Public Property L_Var As String = "D" Implements IRoofTypeBase.L_Var
    Public Property W_Var As String = "L" Implements IRoofTypeBase.W_Var
    ''' <summary>
    ''' Smaller plan dimension in feet; for example, L = 30 and D = 40 give 30.
    ''' </summary>
    Public ReadOnly Property Least_Hor_Dim() As Double Implements IRoofTypeBase.Least_Hor_Dim
        Get
            Return Math.Min(L.Feet, D.Feet)
        End Get
    End Property
    Public Property Htover As New Units.Boolean(Me, "", "", Nothing, NameOf(Htover)) Implements IRoofTypeBase.Htover
    Public Property Htman As Double Implements IRoofTypeBase.Htman
#End Region
    Private _WindFlow As String = "Clear"
    ''' <summary>
    ''' Unlike HtEntry and ColumnShape, the setter neither limits the value to WindFlowList nor runs
    ''' Validate.
    ''' </summary>
    Public Property WindFlow As String Implements IRoofTypeOpen.WindFlow
        Get
            Return _WindFlow
        End Get
        Set(Value As String)
            _WindFlow = Value
        End Set
    End Property
    Private _WindFlowList As IEnumerable(Of String) = {"Clear", "Obstructed"}
    Public ReadOnly Property WindFlowList() As IEnumerable(Of String)
        Get
            Return _WindFlowList
        End Get
    End Property
    Public Property WindFlowUI As New UIDropDown(Me, NameOf(WindFlow), "Flow", "Clear wind flow denotes relatively unobstructed wind flow with blockage <= 50%.  Obstructed wind flow denotes objects below roof inhibiting wind flow > 50% blockage.", NameOf(WindFlowUI)) _
        With {.Description = "Wind Flow Method", .BindItemSource = NameOf(WindFlowList)}
#Region "Pitch and Slope"
    ''' <summary>
    ''' Records whether Pitch or SlopeValue was set last; FileIO saves and restores it.
    ''' </summary>
    Private _RE As String = "Pitch"
    ''' <summary>
    ''' Setting pitch also recomputes the slope in degrees and marks pitch as the last entry, so the
    ''' two values stay consistent.
    ''' </summary>
    Public Property Pitch As Double
        Get
            Return _Pitch
        End Get
        Set(Value As Double)
            _RE = "Pitch"
            _Pitch = Value
            _SlopeValue = PitchToDeg(_Pitch)
            Validate()
        End Set
    End Property
    Private _Pitch As Double = 0
    Public Property PitchUI As New UIEntry(Me, NameOf(Pitch), PublicConst.UITypes.TextBox, Unit.Angular.Pitch, "Pitch", "Enter the pitch of the roof, and then the ridge height will be calculated automatically.   A 3:12 roof pitch is entered as 3.", NameOf(PitchUI)) _
        With {.Description = "Pitch of Roof", .Col0Color = Brushes.Bisque}

    ''' <summary>
    ''' Slope in degrees, the value that every tan() height formula uses. Setting it recomputes the
    ''' pitch and marks slope as the last entry. Subclasses may override it.
    ''' </summary>
    Public Overridable Property SlopeValue As Double Implements IRoofTypeBase.SlopeValue, IRoofTypeOpen.Slope
        Get
            Return _SlopeValue
        End Get
        Set(Value As Double)
            _RE = "Slope"
            _SlopeValue = Value
            _Pitch = DegToPitch(_SlopeValue)
            Validate()
        End Set
    End Property
    Private _SlopeValue As Double = 0
    ''' <summary>
    ''' Display wrapper whose value comes from SlopeValue via BaseOverride, so it has no stored
    ''' value of its own.
    ''' </summary>
    Public Property Slope As New Units.Angular(Me, "θ", "The calculated slope of roof", Nothing,, NameOf(Slope)) _
        With {.Col0Color = Brushes.Bisque, .BaseOverride = NameOf(SlopeValue)} Implements IRoofTypeBase.Slope
#End Region


#Region "Enclosed Roof"
#Region "Chapter27"
#Region "Pt.1"

    Public Property CurrentMWFRSRef As RefEntry Implements IRoofTypeBase.CurrentMWFRSRef
    Public Property CurrentCCRef As RefEntry
    ''' <summary>
    ''' Returns half the along-wind dimension, D for the listed parallel names and L for the listed
    ''' normal names, and 0 for any other name.
    ''' </summary>
    Public Overridable Function Dist_Windward_Edge_To_Centroid(ByVal WindDirection As String, ByVal Panel As ClsPanel) As Double Implements IRoofTypeBase.Dist_Windward_Edge_To_Centroid
        Select Case WindDirection
            Case "Parallel to Ridge", "Wind Dir +X", "Parallel to Ridge -X", "Wind Dir -X"
                Return D.Feet / 2
            Case "Normal to Ridge", "Wind Dir +Y", "Normal to Eave", "Wind Dir -Y"
                Return L.Feet / 2
        End Select
        Return 0
    End Function
#End Region
#End Region
#End Region
#Region "Columns"
    ''' <summary>
    ''' Columns count only when the box is checked, the mean height is positive, there are at least
    ''' two columns each way and a shape is set. In VB an unset (Nothing) string equals "", so an
    ''' unset shape also fails. Non-short-circuit And means Ht() is evaluated every time.
    ''' </summary>
    Public Function IsColumnValid() As Boolean
        Return IsColumn And Ht() > 0 And ColumnNx.All >= 2 And ColumnNy.All >= 2 And ColumnShape <> ""
    End Function
    ''' <summary>
    ''' True when columns are off; the inverse of IsColumn.
    ''' </summary>
    Public ReadOnly Property IsColumnVisibility() As Boolean
        Get
            Return Not IsColumn
        End Get
    End Property
    Public Property IsColumn As New Units.Boolean(Me, "IsCol", "Include Supporting Columns", "Check this box if the roof is supported on columns and you would like to include the wind load calculations for those columns. Unchecking will exclude any consideration of columns.", NameOf(IsColumn)) Implements IRoofTypeOpen.IsColumn
    Public Property ColumnNx As New Units.Integer(Me, Html.Subscript("N", "x"), "# of Columns Along Ridge", "Enter the number of columns that are to be included along the direction of the ridge. There should be a minimum of 2 entered", PublicConst.Sign.Positive, NameOf(ColumnNx)) With {.SetVisibility = Function(x As OpenRoofTypeBase) CBool(x.IsColumn)}
    Public Property ColumnNy As New Units.Integer(Me, Html.Subscript("N", "y"), "# of Columns Normal to Ridge", "Enter the number of columns that are to be included normal (Perpendicular) to the direction of the ridge. There should be a minimum of 2 entered",, NameOf(ColumnNy)) With {.SetVisibility = Function(x As OpenRoofTypeBase) CBool(x.IsColumn)}
    ''' <summary>
    ''' Shown only when columns are on and at least one direction has more than two columns, since
    ''' only then are there interior grid points.
    ''' </summary>
    Public Property IsInterior As New Units.Boolean(Me, "IsInt", "Include Interior Columns", $"Check this box will continue the column array into the interior of the building. Unchecking will only place columns along the perimeter of the building. This option is only applicable if {ColumnNx} or {ColumnNy} is greater than 2.", NameOf(IsInterior)) _
    With {.SetVisibility = Function(x As OpenRoofTypeBase) IsColumn.Value AndAlso (ColumnNx.All > 2 Or ColumnNy.All > 2)}
    Public Property ColumnOx As New Units.Length(Me, Html.Subscript("O", "x"), "End Column Offset", "Enter the offset in the direction along the ridge at each end of the first/last column.  If zero is entered then the column is assumed to be flush with the ends", PublicConst.Sign.Positive, NameOf(ColumnOx)) With {.SetVisibility = Function(x As OpenRoofTypeBase) CBool(x.IsColumn)}
    Public Property ColumnOy As New Units.Length(Me, Html.Subscript("O", "y"), "Side Column Offset", "Enter the offset in the direction perpendicular to the ridge at each end of the first/last column.  If zero is entered then the column is assumed to be flush with the sides", PublicConst.Sign.Positive, NameOf(ColumnOy)) With {.SetVisibility = Function(x As OpenRoofTypeBase) CBool(x.IsColumn)}
    Public Property ColumnWidth As New Units.Length(Me, Html.Subscript("W", "c"), "Column Width", "Enter the width of the column. If column is a cylinder, enter the outer diameter. If column is a square then enter the width of one face.  If cylinder is an octagon or hexagon then enter the distance from apex to apex across the full width of the section.", PublicConst.Sign.Positive, NameOf(ColumnWidth)) With {.SetVisibility = Function(x As OpenRoofTypeBase) CBool(x.IsColumn)} Implements IRoofTypeOpen.ColumnWidth
    Public ReadOnly Property ColumnShapeList() As IEnumerable(Of String)
        Get
            Return _ColumnShapeList
        End Get
    End Property
    Private _ColumnShapeList As IEnumerable(Of String) = {"Round Moderately Smooth", "Round Rough", "Round Very Rough", "Square Wind Normal to Face", "Hexagonal", "Octagonal"}

    Public Property ColumnShape As String Implements IRoofTypeOpen.ColumnShape
        Get
            Return _ColumnShape
        End Get
        Set(Value As String)
            If Not Value.In(ColumnShapeList) Then Value = ColumnShapeList(0)
            _ColumnShape = Value
            Validate()
        End Set
    End Property
    Private _ColumnShape As String
    Public Property ColumnShapeUI As New UIDropDown(Me, NameOf(ColumnShape), "Shape", "The shape of the column which is used to determine the shape factor.  A round column will have lower wind loads than a square column.", NameOf(ColumnShapeUI)) _
        With {.Description = "Shape of Column", .BindItemSource = NameOf(ColumnShapeList), .SetVisibility = Function(x As OpenRoofTypeBase) CBool(x.IsColumn)}

    ''' <summary>
    ''' Lays out a uniform grid of column centres around the plan origin. X spans D and Y spans L,
    ''' each less one column width and twice the end offset. For example, D = 40 ft, width 1 ft, Ox
    ''' = 0 and Nx = 4 give Wx = 39 and spacing 13, with X at −19.5, −6.5, 6.5 and 19.5. The divide
    ''' by N−1 needs at least two columns, which IsColumnValid ensures before Columns reads this.
    ''' </summary>
    Private ReadOnly Property ColumnBasePoints As List(Of Point3D)
        Get
            Dim Wx = D.Feet - ColumnWidth.Feet - 2 * ColumnOx.Feet
            Dim nWx = Wx / (ColumnNx.All - 1)
            Dim Ly = L.Feet - ColumnWidth.Feet - 2 * ColumnOy.Feet
            Dim nLy = Ly / (ColumnNy.All - 1)
            Dim X = -Wx / 2
            Dim Y = -Ly / 2
            Dim Points As New List(Of Point3D)
            For ix = 0 To ColumnNx.All - 1
                Dim IsRoofPerimeter_X = ix = 0 Or ix = ColumnNx.All - 1
                For iy = 0 To ColumnNy.All - 1
                    Dim IsRoofPerimeter_y = iy = 0 Or iy = ColumnNy.All - 1
                    ' With interior columns off, only points on the first or last row or column
                    ' are kept. For example, a 3×3 grid then gives 8 points: the ring without the
                    ' centre.
                    If IsInterior.Value Or (Not IsInterior.Value AndAlso (IsRoofPerimeter_X Or IsRoofPerimeter_y)) Then
                        Points.Add(New Point3D(X, Y, 0))
                    End If
                    Y += nLy
                Next
                ' Y restarts at the first row for each new X line of columns.
                Y = -Ly / 2
                X += nWx
            Next
            Return Points
        End Get
    End Property

    ''' <summary>
    ''' Height given to a column at plan position Y; here every column gets the mean height.
    ''' Subclasses can override it so the height varies across the slope.
    ''' </summary>
    Protected Overridable Function ColumnHeight(ByVal Y As Double) As Object
        Return Ht()
    End Function

    ''' <summary>
    ''' Returns an empty list unless IsColumnValid. Otherwise each grid point becomes a column
    ''' modelled as a chimney collection of the set height, width in feet and shape.
    ''' </summary>
    Protected ReadOnly Property Columns As List(Of ClsOpenRoofColumn) Implements IRoofTypeOpen.Columns
        Get
            Dim retval As New List(Of ClsOpenRoofColumn)
            If IsColumnValid() Then
                For Each Pt In ColumnBasePoints
                    retval.Add(New ClsOpenRoofColumn(Pt, New ClsChimney_Collection(ColumnHeight(Pt.Y), 0, ColumnWidth.Feet, ColumnShape)))
                Next
            End If
            Return retval
        End Get
    End Property
    ''' <summary>
    ''' Gathers the panels of every column. Each column's panels are moved by its base point in X
    ''' and Y, then cloned into the result, so each column appears at its grid position.
    ''' </summary>
    Public ReadOnly Property PanelsColumns As ClsPanel_Collection
        Get
            Dim retval As New ClsPanel_Collection
            If IsColumnValid() Then
                For Each Column As ClsOpenRoofColumn In Columns
                    Dim Panels1 = Column.Column.Panels()
                    Panels1.Move(Column.BasePoint.X, Column.BasePoint.Y, 0)
                    retval.Add(Panels1.Clone)
                Next
            End If
            Return retval
        End Get

    End Property
#End Region
#Region "Fascia"
    ''' <summary>
    ''' Turns the fascia on; Validate only warns above 5°, so it can still be used on steeper roofs.
    ''' </summary>
    Public Property IsFascia As New Units.Boolean(Me, "IsFascia", "Include Fascia", "Include a Fascia panel underneath the roof. This option is only available when the slope of the roof is ≤ 5°.", NameOf(IsFascia)) Implements IRoofTypeOpen.IsFascia
    Public Property FasciaHeight As New Units.Length(Me, Html.Subscript("H", "f"), "Fascia Height", "The vertical height of the fascia which will be placed directly beneath the roof line and it will follow the slope of the roof line.", PublicConst.Sign.Positive, NameOf(FasciaHeight)) With {.SetVisibility = Function(x As OpenRoofTypeBase) CBool(x.IsFascia), .SetDefaultFeetMeters = True}
#End Region
    ''' <summary>
    ''' The array order here is the order in which entries are shown and the order in which Help
    ''' describes them.
    ''' </summary>
    Public ReadOnly Property UserInput() As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            Return (New Object() {HelpButtonUI, RoofTypeNameUI, PitchUI, Slope, HtEntryUI, EHtUI, HUI, RHtUI, L, D, WindFlowUI, UIEntriesTransFrames _
                   , IsColumn, IsInterior, ColumnNx, ColumnNy, ColumnOx, ColumnOy, ColumnWidth, ColumnShapeUI _
                   , IsFascia, FasciaHeight}).IEntries
        End Get
    End Property
    ''' <summary>
    ''' Must stay declared above HelpButtonUI, because field initializers run in declaration order
    ''' and the button's text reads this value.
    ''' </summary>
    Protected Property HelpText As String = "Roof Type"
    Public ReadOnly Property HelpButton As String
        Get
            Return "Help"
        End Get
    End Property
    Public Property HelpButtonUI As New UIButton(Me, NameOf(HelpButton), "Help", $"Click to obtain help on how to enter {HelpText}.", NameOf(HelpButtonUI)) With {.Description = $"Help on {HelpText}", .ClickMethod = New Action(AddressOf HelpButtonClick)}
    ''' <summary>
    ''' Fields such as _ColumnShape are set directly, so no setter validates mid-construction.
    ''' Validation is switched on only as the last step.
    ''' </summary>
    Sub New()
        Me.Parapet = New ClsParapet
        Me.Header = "Open Building"
        ColumnNx.All.Value = 2
        ColumnNy.All.Value = 2
        ColumnWidth.Inches.Value = 12
        _ColumnShape = "Square Wind Normal to Face"
        IsFascia.Value = False
        FasciaHeight.Feet.Value = 1
        DisableValidation = False
    End Sub
    Private Sub HelpButtonClick()
        WPFOutput.ViewHelp($"{HelpText} Help", Help())
    End Sub
    ''' <summary>
    ''' Keeps the help button's description and tooltip in step with a new help subject; changing
    ''' HelpText alone would leave the button text set at construction.
    ''' </summary>
    Protected Sub UpdateHelp(ByVal newText As String)
        HelpText = newText
        HelpButtonUI.Description = $"Help on {HelpText}"
        HelpButtonUI.ToolTip = $"Click to obtain help on how to enter {HelpText}."
    End Sub

    ''' <summary>
    ''' Builds help from the current UserInput entries plus two fixed paragraphs on columns and
    ''' transverse frames, titled with RoofTypeName.
    ''' </summary>
    ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional ByVal HeaderTextHorizontalAlignment As HorizontalAlignment = Windows.HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Dim CustomAdditionalText = New ClsOutput_Collection
            CustomAdditionalText.AddLineMulti("When considering an open building there is an option to consider the columns which support the roof. The application allows for the user to model a set of columns assuming that they follow a uniform array with the same spacing in each direction. There are not provisions to consider a unique set of support columns at this time. The wind loads on the columns are analyzed using the criteria provided in the standard for Chimneys of a certain shape. No shielding is considered from one column to the other, or from the fascia (if applicable), because the standard does not provide a method by which to shield and so it is more conservative to not shield.")
            CustomAdditionalText.AddBlank()
            CustomAdditionalText.AddLineMulti("For pitched roofs ≤ 45° there are special considerations provided for considering the loads on transverse frames.  It is assumed that this should not be considered in conjunction with the inclusion of columns; however, the software will still allow you to select both and so the user should use caution with the results.")
            CustomAdditionalText.AddBlank()

            Return HelpBuilder.Standard(UserInput, $"{RoofTypeName} Open Roof", $"{RoofTypeName} Open Roof", , , CustomAdditionalText, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property
    ''' <summary>
    ''' Re-entrancy guard: reading the height getters or raising change events can trigger setters
    ''' that call Validate again, and the flag stops that nested run. Errors are cleared first, so
    ''' only the current checks' messages remain.
    ''' </summary>
    Public Overrides Sub Validate()
        If DisableValidation Then Return
        DisableValidation = True
        ClearErrorsAll()
        ' Reading Eht here runs its getter, so the check applies to the derived eave height
        ' whichever height type was entered.
        ValueMeets("EHt", Eht, ">", 0, Unit.Length.Ft_m_3places, Header)
        L.Feet.ValueMeets(">", 0)
        D.Feet.ValueMeets(">", 0)
        ' The three slope checks (and the three pitch checks below) each pass different trailing
        ' flags to ValueMeets.
        ValueMeets("SlopeValue", SlopeValue, ">", 0, Unit.Angular.Degrees.Places2, Header, "", True, False, 0.001)
        ValueMeets("SlopeValue", SlopeValue, "<=", 45, Unit.Angular.Degrees.Places2, Header, "", False, True, 0.001)
        ValueMeets("SlopeValue", SlopeValue, "<", 90, Unit.Angular.Degrees.Places2, Header, "", False, False, 0.001)
        ValueMeets("Pitch", Pitch, ">", 0, Unit.None.Places4, Header, "", True, False, 0.001)
        ValueMeets("Pitch", Pitch, "<=", 12, Unit.None.Places4, Header, "", False, True, 0.001)
        ValueMeets("Pitch", Pitch, "<", 68755, Unit.None.Places4, Header, "", False, False, 0.01)
        TransversFramesValidate()
        ' Transverse frames are rejected above 45°, matching the upper slope limit checked above.
        If Transverse_Frames And SlopeValue > 45 Then Transverse_Frames.AddError("Transverse Frames are only valid for slopes up to 45 Degrees")
        If IsColumn Then
            ColumnNx.All.ValueMeets(">=", 2)
            ColumnNy.All.ValueMeets(">=", 2)
            ColumnWidth.Inches.ValueMeets(">", 0)
            ' Offsets are limited in inches. For example, D = 40 ft (480 in), Nx = 2 and a 12 in
            ' width give Ox < (480 − 24)/2 = 228 in.
            ColumnOx.Inches.ValueMeets("<", (D.Inches - ColumnNx.All * ColumnWidth.Inches) / 2)
            ColumnOy.Inches.ValueMeets("<", (L.Inches - ColumnNy.All * ColumnWidth.Inches) / 2)
        End If
        ' Only a warning, so columns and transverse frames can still be used together.
        If Transverse_Frames And IsColumn Then IsColumn.AddWarning("It is probably not valid to consider Columns and Transverse frames in the same model, recommend using one or the other. If you continue to use both, then please review results with caution.")
        FasciaHeight.Inches.ValueMeets(">", 0)
        If SlopeValue > 5 And IsFascia Then IsFascia.AddWarning($"The standard provides a basis for calculating wind loads on a fascia when the roof slope is ≤ 5°. The slope of this roof is {Format(SlopeValue, "0.0##")}° and since there is no other basis we will still provide the criteria provided by the standard, but the user should be warned that this design is outside of the criteria provided.")
        ' Building-level and settings checks run only once the ASCE object exists.
        If ASCE IsNot Nothing Then
            ASCE.Standard.Building.Validate()
            ASCE.Settings.ValidateCriteria()
        End If

        ' Change notices are raised for the derived heights because their getters recompute from
        ' the entered values, so the UI must re-read them after any edit.
        RaisePropertyChanged(NameOf(Pitch))
        RaisePropertyChanged(NameOf(SlopeValue))
        RaisePropertyChanged(NameOf(Slope))
        RaisePropertyChanged("EHt")
        RaisePropertyChanged(NameOf(RHt))
        RaisePropertyChanged(NameOf(H))

        ' After the notices, the 3D model and the diagram are redrawn, and the guard is released
        ' last so nested calls during redraw do not re-validate.
        IEntryHelper.RaisePropertyChangedAll(Me)
        EyeShotWind1.UpdateEyeshot()
        MainWindowCCDiagramUpdate()
        DisableValidation = False
    End Sub

    ''' <summary>
    ''' Ridge and eave elevations, each shifted by Helev, which here is a zero-inch default.
    ''' </summary>
    Public Function Struc_Elev_List() As IEnumerable(Of Double) Implements IRoofTypeBase.Struc_Elev_List
        Return {RHt + Helev(), Eht + Helev()}
    End Function
    ''' <summary>
    ''' Always returns a new empty collection and ignores assignments, so this roof type has no
    ''' overhangs.
    ''' </summary>
    Public Property Overhangs() As ClsOverhang_Collection Implements IRoofTypeBase.Overhangs
        Get
            Return New ClsOverhang_Collection
        End Get
        Set(value As ClsOverhang_Collection)
            'Do Nothing
        End Set
    End Property
    ''' <summary>
    ''' Heads the echo with roof type and enclosure class from the building, then appends the
    ''' standard echo of this object's inputs.
    ''' </summary>
    Public Function InputEcho() As ClsOutput_Collection Implements IRoofTypeBase.InputEcho
        Dim retval As New ClsOutput_Collection
        retval.AddHdr(0, "Building", "Building:")
        retval.AddDescVal2Col("Roof Type", RoofTypeName, Unit.String, "Enclosure Classification", ASCE.Standard.Building.BuildingType, Unit.String)

        retval.Add(InputEchoBuilder.Standard(Me))
        retval.AddBlank()
        Return retval
    End Function

    ''' <summary>
    ''' Each value is read or written under the prefix plus its key; the second argument is the
    ''' default used when the key is absent.
    ''' </summary>
    Public Overrides Sub FileIO(ByVal prefix As String)
        L.Feet.LineIO(prefix & NameOf(L), 20)
        D.Feet.LineIO(prefix & NameOf(D), 20)

        LineIO(prefix & NameOf(WindFlow), _WindFlow, "Clear")
        ' These fields are read and written directly, without the setters. On load, neither slope
        ' nor pitch is recomputed from the other (a missing pitch is taken from the slope), and
        ' Validate does not run. _RE keeps which of the two was entered last.
        LineIO(prefix & "RE", _RE, "Slope")
        LineIO(prefix & "Theta", _SlopeValue, 30)
        LineIO(prefix & NameOf(Pitch), _Pitch, DegToPitch(_SlopeValue))

        ' Height fields are restored as stored; which height the getters treat as input depends on
        ' the restored _HtEntry.
        LineIO(prefix & NameOf(HtEntry), _HtEntry, "Mean")
        LineIO(prefix & NameOf(H), _H, 20)
        LineIO(prefix & "EHt", _Eht, 20)
        LineIO(prefix & "RHt", _RHt, 20)
        FileIOTransverseFrames(prefix)

        ' Column settings are stored in inches or raw counts, with defaults matching the
        ' constructor: two by two, 12 in wide, square shape.
        IsColumn.All.LineIO(prefix & NameOf(IsColumn), False)
        IsInterior.All.LineIO(prefix & NameOf(IsInterior), False)
        ColumnNx.All.LineIO(prefix & NameOf(ColumnNx), 2)
        ColumnNy.All.LineIO(prefix & NameOf(ColumnNy), 2)
        ColumnOx.Inches.LineIO(prefix & NameOf(ColumnOx), 0)
        ColumnOy.Inches.LineIO(prefix & NameOf(ColumnOy), 0)
        ColumnWidth.Inches.LineIO(prefix & NameOf(ColumnWidth), 12)
        LineIO(prefix & NameOf(ColumnShape), ColumnShape, "Square Wind Normal to Face")

        IsFascia.All.LineIO(prefix & NameOf(IsFascia), False)
        FasciaHeight.Feet.LineIO(prefix & NameOf(FasciaHeight), 1)
    End Sub

    ''' <summary>
    ''' Keeps only panels on the "Overhang" layer; if Panels returns Nothing, so does this.
    ''' </summary>
    Public Function OHPanels() As ClsPanel_Collection Implements IRoofTypeBase.OHPanels
        Dim AllPanels = Panels()
        If AllPanels Is Nothing Then Return Nothing
        Return AllPanels.Filtered(Function(x) x.LayerType = "Overhang")
    End Function

    ''' <summary>
    ''' Reads sizes and heights from the building's current roof type, not from this object. It then
    ''' draws a plan length dimension, an eave height dimension, a ridge height dimension when the
    ''' ridge is above the eave, and a plan width dimension, all centred on the origin. If any step
    ''' throws, the entities added so far are still returned.
    ''' </summary>
    Public Overridable Function DimensionsEntities(ByVal TextSize As Double) As devDept.Eyeshot.EntityList Implements IRoofTypeBase.DimensionsEntities
        DimensionsEntities = New devDept.Eyeshot.EntityList
        Try
            Dim Trans As New ClsEntityTransformation

            Dim strLength As String = ASCE.Standard.Building.CurrentRoofType.L_Var
            Dim strWidth As String = ASCE.Standard.Building.CurrentRoofType.W_Var
            Dim L = ASCE.Standard.Building.CurrentRoofType.Length_Of_Ridge
            Dim B = ASCE.Standard.Building.CurrentRoofType.WidthNorm_To_Ridge
            Dim RidgeOffset = If(ASCE?.Standard?.Building?.CurrentRoofType?.RidgeOffset, New Length)
            DimensionsEntities.Add(DimensionHorizontal.Create(Plane.XY, New Point3D(-L / 2, -B / 2, 0), New Point3D(L / 2, -B / 2, 0), L, ZalsaDex.Unit.Length.Ft_m_3places, strLength, Trans, TextSize, -0.25 * B, True, True, False, True), "Dimensions")
            Dim EaveHt = ASCE.Standard.Building.EHt
            Dim RidgeHt = ASCE.Standard.Building.RHt
            DimensionsEntities.Add(DimensionVertical.Create(Plane.ZY, New Point3D(L / 2, B / 2, 0), New Point3D(L / 2, B / 2, EaveHt), EaveHt, ZalsaDex.Unit.Length.Ft_m_3places, "EHt", Trans, TextSize, 0.3 * B, True, True), "Dimensions")
            ' A flat roof has equal eave and ridge heights, so the ridge dimension is skipped.
            If EaveHt < RidgeHt Then DimensionsEntities.Add(DimensionVertical.Create(Plane.ZY, New Point3D(L / 2, -B / 2, 0), New Point3D(L / 2, 0, RidgeHt), RidgeHt, ZalsaDex.Unit.Length.Ft_m_3places, "RHt", Trans, TextSize, -0.5 * B, True, True), "Dimensions")
            DimensionsEntities.Add(DimensionHorizontal.Create(Plane.YX, New Point3D(L / 2, -B / 2, 0), New Point3D(L / 2, B / 2, 0), B, ZalsaDex.Unit.Length.Ft_m_3places, strWidth, Trans, TextSize, 0.35 * L, True, True, True, True), "Dimensions")
        Catch ex As Exception
            If Valretro_ApplicationInfo.IsValretroMasterUser Then Stop
        End Try
    End Function

    ''' <summary>
    ''' For "Wind Dir 0 Deg" and "Wind Dir 180 Deg", L is the dimension parallel to the wind; any
    ''' other direction string gives D.
    ''' </summary>
    Public Function L_WidthParToWind(ByVal Wind_Direction As String) As Parameter Implements IRoofTypeBase.L_WidthParToWind
        Dim retval As Double = If(Wind_Direction.In({"Wind Dir 0 Deg", "Wind Dir 180 Deg"}), L.Feet.Value, D.Feet.Value)
        Return New Parameter(retval, "L", "Building Dimension Parallel to Wind", Unit.Length.Ft_m_3places)
    End Function
    ''' <summary>
    ''' The mirror of L_WidthParToWind: D for 0° and 180°, L otherwise.
    ''' </summary>
    Public Function B_WidthNormToWind(ByVal Wind_Direction As String) As Parameter Implements IRoofTypeBase.B_WidthNormToWind
        Dim retval As Double = If(Wind_Direction.In({"Wind Dir 0 Deg", "Wind Dir 180 Deg"}), D.Feet.Value, L.Feet.Value)
        Return New Parameter(retval, "B", "Building Dimension Normal to Wind", Unit.Length.Ft_m_3places)
    End Function
    Public Overridable Function Length_Of_Ridge() As Double Implements IRoofTypeBase.Length_Of_Ridge
        Return D.Feet
    End Function
    Public Overridable Function WidthNorm_To_Ridge() As Double Implements IRoofTypeBase.WidthNorm_To_Ridge
        Return L.Feet
    End Function
    Public MustOverride Function Panels() As ClsPanel_Collection Implements IRoofTypeBase.Panels, IRoofTypeOpen.Panels
    ''' <summary>
    ''' Layer names for this roof's entities; "Dimensions" is the layer used in DimensionsEntities.
    ''' </summary>
    Public Overridable Function GetLayers() As String() Implements IRoofTypeBase.GetLayers
        Return {"Dimensions", "Roof", "Other", "Fascia"}
    End Function

#Region "Parapet"
    Public Property Parapet() As ClsParapet Implements IRoofTypeBase.Parapet
#End Region
#Region "Arch or Elevated Roofs"
    Public ReadOnly Property ArchElevated() As Boolean Implements IRoofTypeBase.ArchElevated
        Get
            Throw New NotImplementedException
        End Get
    End Property
    Public Function ElevatedType() As Units.String Implements IRoofTypeBase.ElevatedType
        Throw New NotImplementedException
    End Function
    ''' <summary>
    ''' Returns a new length defaulting to 0 in on every call, so elevations built from it are not
    ''' raised.
    ''' </summary>
    Public Function Helev() As Units.Length Implements IRoofTypeBase.Helev
        Dim retval As New Units.Length(Me, "Helev", "", "",, NameOf(Helev)) With {.SetDefaultValue = Units.Length.From.Inches(0)}
        Return retval
    End Function
    Public Function Nx() As Units.Integer Implements IRoofTypeBase.Nx
        Throw New NotImplementedException()
    End Function

    Public Function Ny() As Units.Integer Implements IRoofTypeBase.Ny
        Throw New NotImplementedException()
    End Function

    Public Function Wx() As Units.Length Implements IRoofTypeBase.Wx
        Throw New NotImplementedException()
    End Function

    Public Function Wy() As Units.Length Implements IRoofTypeBase.Wy
        Throw New NotImplementedException()
    End Function

    Public Sub CreateMWFRSCh27Pt1Col() Implements IRoofTypeBase.CreateMWFRSCh27Pt1Col
        Throw New NotImplementedException()
    End Sub

    Public Property Ap As Units.Area Implements IRoofTypeBase.Ap
    Public Property Apxz As Units.Area Implements IRoofTypeBase.Apxz
    Public Property Apyz As Units.Area Implements IRoofTypeBase.Apyz
    Public Property Asxz As Units.Area Implements IRoofTypeBase.Asxz
    Public Property Asyz As Units.Area Implements IRoofTypeBase.Asyz
    ''' <summary>
    ''' Takes the roof area from the subclass's panels and copies it as a quantity owned by this
    ''' object.
    ''' </summary>
    Public ReadOnly Property RoofArea() As Units.Area Implements IRoofTypeBase.RoofArea
        Get
            Return Panels().Roof_Area.CopyTo(Me, NameOf(RoofArea))
        End Get
    End Property
    Public Property Nmodule() As Units.Integer Implements IRoofTypeBase.Nmodule
    Public Property Wmodule() As Units.Length Implements IRoofTypeBase.Wmodule
    Public Property GCPiMan() As Double Implements IRoofTypeBase.GCPiMan
    Public Property GCPiOverride() As Units.Boolean Implements IRoofTypeBase.GCPiOverride
    Public Property ArchRiseToSpan() As Double Implements IRoofTypeBase.ArchRiseToSpan
        Get
            Throw New NotImplementedException()
        End Get
        Set(Value As Double)
            Throw New NotImplementedException()
        End Set
    End Property
    Public Property Helev_Value() As Double Implements IRoofTypeBase.Helev_Value
        Get
            Throw New NotImplementedException()
        End Get
        Set(Value As Double)
            Throw New NotImplementedException()
        End Set
    End Property
    ''' <summary>
    ''' Always reports not elevated; assigned values are ignored.
    ''' </summary>
    Public Property IsElevated() As Boolean Implements IRoofTypeBase.IsElevated
        Get
            Return False
        End Get
        Set(Value As Boolean)
        End Set
    End Property
    ''' <summary>
    ''' Reads return a new empty length.
    ''' </summary>
    Public Property Zi As Units.Length Implements IRoofTypeBase.Zi
        Get
            Return New Units.Length
        End Get
        Set(value As Units.Length)
            Throw New NotImplementedException()
        End Set
    End Property
    Public Property W As Units.Length Implements IRoofTypeBase.W
        Get
            Return New Units.Length
        End Get
        Set(value As Units.Length)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Function Cp_Roof_NormRidge(WindDirection As String, determineRoofCpNormRidge As EnclosedRoofDelegate.DelegateDetermineRoofCpNormRidge, deetermineRoofCpParRidge As EnclosedRoofDelegate.DelegateDetermineRoofCpParRidge, determineWallCpWindward As EnclosedRoofDelegate.DelegateDetermineWallCpWindward) As ClsCp_Roof_Collection Implements IRoofTypeBase.Cp_Roof_NormRidge
        Throw New NotImplementedException()
    End Function
    Public Function HtWall(WindDirection As String) As Double Implements IRoofTypeBase.HtWall
        Throw New NotImplementedException()
    End Function

    Public Function WallPanels(Panels1 As ClsPanel_Collection, WindDirection As String, Zmax As Double, Zmin As Double, IsParapet As Boolean, IsSubStruc As Boolean) As ClsWallPanels Implements IRoofTypeBase.WallPanels
        Throw New NotImplementedException()
    End Function

    Public Function Cp_Roof_ParRidge(WindDirection As String, determineRoofCpParRidge As EnclosedRoofDelegate.DelegateDetermineRoofCpParRidge, determineRoofCpNormRidge As EnclosedRoofDelegate.DelegateDetermineRoofCpNormRidge, determineWallCpWindward As EnclosedRoofDelegate.DelegateDetermineWallCpWindward, Optional IsFloor As Boolean = False) As ClsCp_Roof_Collection Implements IRoofTypeBase.Cp_Roof_ParRidge
        Throw New NotImplementedException()
    End Function
    Public Function PanelsSubstructure() As ClsPanel_Collection Implements IRoofTypeBase.PanelsSubstructure
        Throw New NotImplementedException()
    End Function
    Private Sub PanelsElevated(ByRef PanelsBuilding As ClsPanel_Collection) Implements IRoofTypeBase.PanelsElevated
        Throw New NotImplementedException()
    End Sub
    Public Function SlopeCC() As Angular Implements IRoofTypeBase.SlopeCC
        Return New Angular()
    End Function
    ''' <summary>
    ''' Roof extent along the ridge, read live from D in inches, the same base unit as HtAboveGrade.
    ''' </summary>
    Public Function Xroof() As Units.Length Implements IRoofTypeBase.Xroof
        Return New Units.Length(Me, Html.Subscript("W", "roof"), "Width of Roof Along Ridge",, , NameOf(Xroof)) With {.SetDefaultFeetMeters = True, .BaseOverrideGet = Function(x As OpenRoofTypeBase) x.D.Inches}
    End Function
    ''' <summary>
    ''' Roof extent across the ridge, read live from L in inches.
    ''' </summary>
    Public Function Yroof() As Units.Length Implements IRoofTypeBase.Yroof
        Return New Units.Length(Me, Html.Subscript("L", "roof"), "Length of Roof Normal to Ridge",, , NameOf(Yroof)) With {.SetDefaultFeetMeters = True, .BaseOverrideGet = Function(x As OpenRoofTypeBase) x.L.Inches}
    End Function
    ''' <summary>
    ''' The origin, matching the centred layout used for the column grid and dimension points.
    ''' </summary>
    Public Function RoofCenter() As Point2D Implements IRoofTypeBase.RoofCenter
        Return Point2D.Origin
    End Function

#End Region


End Class

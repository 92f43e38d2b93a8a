' Models a solid sign or wall for wind-load input and geometry, in ASCE 7 terms. The sign's
' dimensions, solidity and options are unit-aware parameters that also drive the input UI. Setting
' Zone or ColumnShape calls Validate. Validate checks the inputs against each other, raises
' property-change notifications and refreshes the 3D view. Panels turns the same values into the
' face, optional return-corner and optional column panels. FileIO persists every parameter under
' keys built from Name, and IsColumnValid gates both the column geometry and the column panels.
Imports System.Windows
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry
Imports ZalsaDex
Imports ZalsaDex.Units

<Serializable>
Public Class ClsSolidSign
    Inherits ClsStructureBase
    Implements IUserInput
    Implements IStructure

    ''' <summary>
    ''' Backing store for Zone; the setter only ever stores a value from ZoneList.
    ''' </summary>
    Private _Zone As String
    Private _ColumnShape As String
    ''' <summary>
    ''' Last column collection built by the Column property; it is kept when later inputs make
    ''' columns invalid.
    ''' </summary>
    Private _Column As ClsChimney_Collection

    ''' <summary>
    ''' Overall height from grade to the top; Validate requires it to be at least S, and strictly
    ''' greater when columns are used.
    ''' </summary>
    Public Property H As Length = New Length(Me, "h", "Height from grade to top.", "Height from ground to the top of sign/frame. If the sign/frame is on the ground, then this will be the same as 's'.", PublicConst.Sign.Main_Structure, "H") With {.SetDefaultFeetMeters = True}
    Public Property S As Length = New Length(Me, "S", "Height of Sign/Frame", "Vertical Height of Sign/Frame not taking into consideration if it is elevated above grade.", PublicConst.Sign.Main_Structure, "S") With {.SetDefaultFeetMeters = True}
    Public Property B As Length = New Length(Me, "B", "Width of Sign/Frame", "Horizontal width of the Sign/Frame.", PublicConst.Sign.Main_Structure, "B") With {.SetDefaultFeetMeters = True}
    Public Property T As Length = New Length(Me, "T", "Thickness/Depth of Sign.", $"The thickness (or depth) of the Sign/Frame from the front side to the back side. This is used to calculate {Html.Subscript("R", "max")} and {Html.Subscript("R", "min")}, which in some scenarios are used to calculate e and {Html.Subscript("C", "f")} respectively.", PublicConst.Sign.Main_Structure, "T") With {.SetDefaultFeetMeters = True}
    ''' <summary>
    ''' Return-corner length; zero means no return corner, so Panels adds no side panels and
    ''' L_WidthParToWind falls back to 1 ft.
    ''' </summary>
    Public Property Lr As Length = New Length(Me, $"L{Html.Subscript("r")}", $"Dimension of return corner L{Html.Subscript("r")}", $"Dimension of return corner.  Enter zero (0) if there is no return corner (Ref Fig 29.4-1)", PublicConst.Sign.Main_Structure, "Lr") With {.SetDefaultFeetMeters = True}
    ''' <summary>
    ''' Validate accepts only 0.7 to 1.0 here, so openings above 30% of the gross area are flagged.
    ''' </summary>
    Public Property Solidity As Units.Dimensionless = New Dimensionless(Me, "ε", "Solidity Ratio", "Ratio of Solid Area to Gross Area.  Value is entered as a decimal value, a 100% solid structure is entered as '1.0', a 70% solid structure is entered as '0.70'.  Please note that ASCE 7 defines a {Name} as one with 30% or less openings in the gross area.", PublicConst.Sign.Main_Structure, "Solidity")
    Public Property AttachWall As Units.Boolean = New Units.Boolean(Me, "AttachWall", "Attached to Wall", "Check if the Sign/Frame is attached to a wall, where the plane of the {Name} is parallel with and in contact with the plane of the wall, and the {Name} does not extend beyond the side or top edges of the wall.  This is also applicable to Sign/Frame attached to but not in direct contact with with the wall, provided the gap between the Sign/Frame and wall is no more than 3 ft [0.9 m] and the edge of the Sign/Frame is at least 3 ft [0.9 m] in from free edges of the wall (i.e. side and top edges and bottom edges of elevated walls) if this option selected then Ch 30 will be used to calculate wind pressures, using GCPi=0.  ZalsaFen will use Fig 30.4-1 (h<=60 ft) and Fig 30.6-1 (h>60 ft)", "AttachWall")
    Public ReadOnly Property ZoneList As IEnumerable(Of String) = {"4", "5"}
    Public Property Zone As String
        Get
            Return _Zone
        End Get
        Set(value As String)
            ' Any value not in ZoneList is replaced by the first entry, "4", before it is stored,
            ' so Zone is always "4" or "5".
            If Not value.In(ZoneList) Then value = ZoneList(0)
            _Zone = value
            ' Changing the zone revalidates at once, so dependent visibility and errors stay
            ' current.
            Validate()
        End Set
    End Property
    ''' <summary>
    ''' The dropdown is shown only while AttachWall is checked.
    ''' </summary>
    Public Property ZoneUI As UIDropDown = New UIDropDown(Me, "Zone", "Zone", "This is only used if the sign is Attached to the Wall. Use Zone 5 if the sign is attached near the corners (Higher pressures), and use Zone 4 when the sign is attached away from the corners (Lower Pressures Refer to Fig 30.4-1 and Fig 30.6-1 for more details).", "ZoneUI") With {.Description = "Zone", .BindItemSource = "ZoneList", .SetVisibility = Function(x As ClsSolidSign) x.AttachWall}
    Public Property DoubleFaced As Units.Boolean = New Units.Boolean(Me, "Dbl", "Double Faced & Sides Enclosed", "Double faced structure where all sides are enclosed have some special considerations that may apply to case B.", "DoubleFaced")
    Public Property IsColumn As Units.Boolean = New Units.Boolean(Me, "IsCol", $"Supported on Columns", "If the structure is supported on columns then checking this option will include the wind load on the columns.", "IsColumn")
    Public ReadOnly Property ColumnQtyVisibility As Boolean
        Get
            ' Spacing and offset matter only with two or more columns, so this is true only when
            ' columns are used and the quantity is not 1.
            Return ColumnQty.All <> 1 And IsColumn
        End Get
    End Property

    Public Property ColumnQty As Units.Integer = New Units.Integer(Me, Html.Subscript("N", "c"), "Quantity of Support Columns", "The quantity of columns supporting the structure.  It is assumed that the columns are equally spaced and all of the same size.", PublicConst.Sign.Main_Structure, "ColumnQty") With {.SetDefaultValue = Units.Integer.From.All(1), .SetVisibility = Function(x As ClsSolidSign) x.IsColumn}

    ''' <summary>
    ''' Returns no parameter when the sign is not on columns, so consumers can skip the column count
    ''' entirely.
    ''' </summary>
    Public ReadOnly Property ColumnQtyParam As Parameter
        Get
            If Not IsColumn Then Return Nothing
            Return ColumnQty
        End Get
    End Property

    Public Property ColumnWidth As Units.Length = New Length(Me, Html.Subscript("D", "c"), "Width of Column", "The width of the column in the plan of the structure.  This is the width that will be used for the wind loading calculation on the column.", PublicConst.Sign.Main_Structure, "ColumnWidth") With {.SetVisibility = Function(x As ClsSolidSign) x.IsColumn}
    Public Property ColumnOffset As Units.Length = New Length(Me, Html.Subscript("O", "c"), "Offset of Columns from Centerline", "The assumption is that the columns are symmetric about the centerline of the structure.  Enter the offset of the column group relative to the centerline of the structure.  If the columns are symmetric then leave this as zero.  This option is only used to produce the graphic, it has no bearing on the calculations.", PublicConst.Sign.Main_Structure, "ColumnOffset") With {.SetVisibility = Function(x As ClsSolidSign) x.ColumnQtyVisibility, .SetDefaultFeetMeters = True}
    Public Property ColumnSpacing As Units.Length = New Length(Me, Html.Subscript("S", "c"), "Column Spacing", "The center to center column spacing.  If there is only one (1) column then this field is not used.  This option is only used to produce the graphic, it doesn't have any bearing on the calculations.", PublicConst.Sign.Main_Structure, "ColumnSpacing") With {.SetVisibility = Function(x As ClsSolidSign) x.ColumnQtyVisibility, .SetDefaultFeetMeters = True}
    Public ReadOnly Property ColumnShapeList As IEnumerable(Of String) = {
        "Round Moderately Smooth",
        "Round Rough",
        "Round Very Rough",
        "Square Wind Normal to Face",
        "Hexagonal",
        "Octagonal"}
    Public Property ColumnShape As String
        Get
            Return _ColumnShape
        End Get
        Set(value As String)
            ' Unknown shapes fall back to "Round Moderately Smooth", the first list entry.
            If Not value.In(ColumnShapeList) Then value = ColumnShapeList(0)
            _ColumnShape = value
            Validate()
        End Set
    End Property
    Public Property ColumnShapeUI As New UIDropDown(Me, "ColumnShape", "Shape", "The shape of the column which is used to determine the shape factor.  A round column will have lower wind loads than a square column.", "ColumnShapeUI") With {.Description = "Shape of Column", .BindItemSource = "ColumnShapeList", .SetVisibility = Function(x As ClsSolidSign) x.IsColumn}
    ''' <summary>
    ''' Sets defaults for a 10 ft by 10 ft sign whose top is at 20 ft, with no wall attachment and
    ''' no columns.
    ''' </summary>
    Public Sub New()
        'Set Default Values
        H.Feet.Value = 20
        B.Feet.Value = 10
        S.Feet.Value = 10
        Lr.Feet.Value = 1
        Solidity.Places4.Value = 1
        AttachWall.Value = False
        ' The integer 5 is stored as the string "5", which is in ZoneList, so it is kept.
        Zone = 5
        IsColumn.Value = False
        ColumnShape = "Square Wind Normal to Face"
        ColumnWidth.Inches.Value = 1
        DoubleFaced.Value = False
        Name = "Solid Sign"
        TTip = MultiLine({"An solid sign is a sign comprised of openings making up 30% or less of the gross area."})
        GridSelectItem = New GridSelectImageSettings With {
            .Text = Name,
            .ToolTip = TTip,
            .ImageSource = "/Resources/General/Wizard/Structures/SolidSign.png"
        }
        Header = Name
        UpdateHelp(Name)

        ' Clearing the flag last means later edits run the full Validate. Validate returns at once
        ' whenever this flag is set.
        DisableValidation = False
    End Sub

    ''' <summary>
    ''' Popular with standard values in feet and inches (no dimension will be changed outside of feet and inches)
    ''' </summary>
    Public Overrides Sub FileIO(ByVal prefix As String) Implements IStructure.FileIO
        ' Keys are namespaced by Name without spaces, so the default name gives keys such as
        ' "SolidSign.h". Renaming the structure changes every key.
        prefix += $"{Name.Replace(" ", "")}."

        ' Each LineIO gets a key and a fallback default. Lengths go through their feet values,
        ' except ColumnWidth, which uses inches.
        H.Feet.LineIO(prefix & "h", 20)
        B.Feet.LineIO(prefix & "B", 10)
        Lr.Feet.LineIO(prefix & "Lr", 1)
        S.Feet.LineIO(prefix & "s", 10)
        AttachWall.All.LineIO(prefix & "Att", False)
        ValretroFileIO.LineIO(prefix & "Zone", Zone, "5")
        Solidity.Places4.LineIO(prefix & "Solidity", 1)
        IsColumn.All.LineIO(prefix & "IsColumns", False)
        ColumnQty.All.LineIO(prefix & "Columns_Qty", 1)
        ColumnWidth.Inches.LineIO(prefix & "Columns_Width", 1)
        ValretroFileIO.LineIO(prefix & "Columns_Shape", ColumnShape, "Square Wind Normal to Face")
        DoubleFaced.All.LineIO(prefix & "DoubleFaced", False)
        T.Feet.LineIO(prefix & "t", 0)
        ColumnSpacing.Feet.LineIO(prefix & "Column_Spacing", 0)
        ColumnOffset.Feet.LineIO(prefix & "Column_Offset", 0)
    End Sub

    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            ' This order sets the input order and is also passed to the help builder in Help.
            Return {HelpButtonUI, H, S, B, T, Lr, Solidity, AttachWall, ZoneUI, DoubleFaced, IsColumn, ColumnQty, ColumnWidth, ColumnOffset, ColumnSpacing, ColumnShapeUI}
        End Get
    End Property

    Public Overrides ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection
        Get
            Dim HelpText As New ClsOutput_Collection
            HelpText.AddLineMulti($"ASCE 7 defines a solid sign as one with 70% or greater solid area (Solidity ratio).  The same criteria can be used for a solid sign or wall.  ")
            HelpText.AddBlank()
            HelpText.AddUrl("Article about Solid Signs: ", "https://www.windloads.example/wind-loads-on-solid-signs/", "Wind Loads on Solid Signs")
            HelpText.AddBlank()
            HelpText.AddImage("A710_SolidSign")
            HelpText.AddBlank()
            HelpText.AddVideo("uQfzxdAwmoc")
            HelpText.AddBlank()
            Return HelpBuilders.HelpBuilder.Standard(UIEntries, Name, Name, "", "", HelpText.With, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property
    ''' <summary>
    ''' Rechecks every input rule, then refreshes parents, bindings and the 3D view.
    ''' </summary>
    Public Overrides Sub Validate()
        ' The flag guards against re-entry while this method runs, since the checks and
        ' notifications below can trigger setters that call Validate again.
        If DisableValidation Then Return
        DisableValidation = True

        'Preliminary Preparation
        ClearErrorsAll()

        'Grab Validation Needs (min/max) for all Inputs. Use IUserInput.ValidationCheck.All(outInputString) to generate a string for guidance.
        H.Feet.ValueMeets(">=", 0, , True)
        H.Feet.ValueMeets(">", 0, , True)
        ' With columns there must be a visible column below the sign, so h must exceed s strictly.
        ' A sign on the ground may have h equal to s.
        If IsColumn Then
            H.Feet.ValueMeets(">", S.Feet, "Since sign supported on columns then h must be > s", False)
            S.Feet.ValueMeets("<", H.Feet, "Since sign supported on columns then s must be < h", False)
        Else
            H.Feet.ValueMeets(">=", S.Feet, "h must be ≥ s", False)
            S.Feet.ValueMeets("<=", H.Feet, "s must be ≤ h", False)
        End If
        B.Feet.ValueMeets(">", 0, , True)
        Solidity.Places4.ValueMeets(">=", 0.7, , True)
        Solidity.Places4.ValueMeets("<=", 1, , False)
        T.Feet.ValueMeets(">", 0, , True)
        If IsColumn Then
            ColumnWidth.Inches.ValueMeets(">", 0, , True)
            If ColumnQty.All <> 1 Then
                ColumnSpacing.Feet.ValueMeets(">", 0, , True)
            End If
        End If
        ' A return corner is only checked when present, and then it must be longer than the sign
        ' thickness.
        If Lr.Feet > 0 Then Lr.Feet.ValueMeets(">", T.Feet, , True)

        'Apply Validations of 'Parent' Objects (That Contain this Item in a Collection)
        If ASCE IsNot Nothing Then ASCE.Settings.ValidateCriteria()

        'Raise Property Change for 'Linked Items' (Other Values Based and Affected by this Item)
        RaisePropertyChanged(NameOf(ColumnQtyVisibility))
        ' Notifies every entry, so SetVisibility lambdas such as ColumnQtyVisibility are
        ' re-evaluated.
        IEntryHelper.RaisePropertyChangedAll(Me)

        EyeShotWind1.UpdateEyeshot()
        DisableValidation = False
    End Sub

    Public ReadOnly Property Column As ClsChimney_Collection
        Get
            ' Rebuilt on every access while inputs are valid. The column height is the gap below
            ' the sign, e.g. h 20 ft and s 10 ft give a 10 ft column. The width is passed in feet.
            If IsColumnValid() Then _Column = New ClsChimney_Collection(H.Feet - S.Feet, 0, ColumnWidth.Feet, ColumnShape)
            ' With invalid inputs this returns whatever was built last, or Nothing if no valid
            ' column was ever built.
            Return _Column
        End Get
    End Property

    Public Overrides Function B_WidthNormToWind(windDirection As String) As Double
        ' The same width is used for every wind direction.
        Return B.Feet.Value
    End Function

    Public Overrides Function L_WidthParToWind(WindDirection As String) As Double
        ' Never less than 1 ft, e.g. Lr 0 gives 1.0 and Lr 3 gives 3.0.
        Return Math.Max(1.0, Lr.Feet.Value)
    End Function

    Public Function InputEcho() As ClsOutput_Collection Implements IStructure.InputEcho
        Return InputEchoBuilder.Standard(Me, 0, $"{Name} Inputs", $"{Name} Inputs:")
    End Function
    Public Overrides Function Ht(Optional Output As ClsOutput_Collection = Nothing) As Double
        ' H is recorded in the output only when a collection is passed.
        Output?.Add(H)
        Return H.Feet
    End Function

    Public Function Panels() As ClsPanel_Collection Implements IStructure.Panels
        ' The sign face is centered on x = 0, with its bottom edge at h - s, and has width B,
        ' depth T and height s.
        Dim PanelList As New ClsPanel_Collection(Name, "Solid Sign", New devDept.Geometry.Point3D(-B.Feet / 2, 0, H.Feet - S.Feet), B.Feet, T.Feet, S.Feet)
        If Lr.Feet > 0 Then
            ' The left return corner runs in +y from the face's left edge, from y = Lr back to y =
            ' 0, over the sign's full height.
            Dim Panel1 As New ClsPanel With {.PtLwrLeft = New devDept.Geometry.Point3D(-B.Feet / 2, Lr.Feet, H.Feet - S.Feet), .PtLwrRight = New devDept.Geometry.Point3D(-B.Feet / 2, 0, H.Feet - S.Feet), .PtUprLeft = New devDept.Geometry.Point3D(-B.Feet / 2, Lr.Feet, H.Feet), .PtUprRight = New devDept.Geometry.Point3D(-B.Feet / 2, 0, H.Feet), .Shape = "Trapezoid", .Location = "Solid Sign", .Desc = "Return Corner"}
            PanelList.Add(Panel1)
            ' The right return corner mirrors the left one at x = +B/2, with its points ordered
            ' from y = 0 to y = Lr.
            Dim Panel2 As New ClsPanel With {.PtLwrLeft = New devDept.Geometry.Point3D(B.Feet / 2, 0, H.Feet - S.Feet), .PtLwrRight = New devDept.Geometry.Point3D(B.Feet / 2, Lr.Feet, H.Feet - S.Feet), .PtUprLeft = New devDept.Geometry.Point3D(B.Feet / 2, 0, H.Feet), .PtUprRight = New devDept.Geometry.Point3D(B.Feet / 2, Lr.Feet, H.Feet), .Shape = "Trapezoid", .Location = "Solid Sign", .Desc = "Return Corner"}
            PanelList.Add(Panel2)
        End If
        If IsColumnValid() Then
            Dim ColumnPanels = Column.Panels()
            ' Shifts the first column so the group centers on the offset. For 3 columns at 8 ft
            ' spacing and zero offset, the start is -8, then 0 and 8.
            ColumnPanels.Move(-ColumnOffset.Feet - (ColumnQty.All - 1) * ColumnSpacing.Feet / 2.0, 0, 0)
            For iCol = 1 To ColumnQty.All.Value
                ' A clone is added on each pass, so moving the working copy afterwards does not
                ' shift columns already added.
                PanelList.Add(ColumnPanels.Clone())
                ColumnPanels.Move(ColumnSpacing.Feet, 0, 0)
            Next
        End If
        Return PanelList
    End Function
    Public Function IsColumnValid() As Boolean
        ' All five conditions must hold. Without a positive column height (h > s), a count, a
        ' width and a shape, no column is built and no column panels are added.
        Return IsColumn And H.Feet > S.Feet And ColumnQty.All > 0 And ColumnWidth.Inches > 0 And ColumnShape <> ""
    End Function

    Public Function Struc_Elev_List() As IEnumerable(Of Double) Implements IStructure.Struc_Elev_List
        ' The sign contributes a single elevation, its top height h.
        Return {Ht()}
    End Function
End Class

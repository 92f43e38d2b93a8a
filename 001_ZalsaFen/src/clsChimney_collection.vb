' Holds a stack of chimney segments, each with top and bottom elevations, a diameter, a shape and
' an additional width, and treats them as one wind-load structure. The constructors and Defaults
' seed the segments, and the Tapered button opens a form whose elevation and diameter lists
' replace every segment. Validate runs behind the DisableValidation flag and checks that
' elevations descend. Panels and PanelsMWFRS turn each segment into geometry, while InputEcho and
' Calculations build report tables from the same segments. FileIO reads or writes the checkbox and
' the items under a name-based prefix, and restores the defaults when no items come back.
Imports System.ComponentModel
Imports System.Windows
Imports ZalsaDex
Imports ZalsaDex.Reports
<Serializable()> _
Public Class ClsChimney_Collection : Inherits ClsStructureCollectionBase(Of ClsChimney)
    Implements IUserInputs, IStructure
    ''' <summary>
    ''' Sets the display name, tooltip, grid image and header, then calls Defaults, so a new
    ''' collection starts with one segment and the checkbox on.
    ''' </summary>
    Public Sub New()
        Name = "Chimney"
        TTip = ValretroFunctions.MultiLine({"A chimney/stack structure.  The chimney could be round, square, hexagonal or octagonal in shape.  The Chimney criteria in ASCE 7 is very broad and could be used to apply to a variety of structures that may take these same shapes. "})
        GridSelectItem = New GridSelectImageSettings With {.Text = Name, .ToolTip = TTip, .ImageSource = "/Resources/General/Wizard/Structures/Chimney.png"}
        Header = Name
        Defaults()
    End Sub
    ''' <summary>
    ''' Unlike the parameterless constructor, this one sets no name, tooltip or header and does not
    ''' call Defaults, so the collection holds only the given segment.
    ''' </summary>
    Public Sub New(_Elev_Top As Double, _Elev_Bot As Double, _Diameter As Double, _Shape As String)
        Add(New ClsChimney(_Elev_Top, _Elev_Bot, _Diameter, _Shape))
    End Sub
    ''' <summary>
    ''' Appends a 100 to 0 segment with a 5 diameter to whatever is already present rather than
    ''' replacing it. It then re-enables validation.
    ''' </summary>
    Public Sub Defaults()
        IsAlwaysFlexGust.Value = True
        Add(New ClsChimney(100, 0, 5, "Round Moderately Smooth"))

        DisableValidation = False
    End Sub
#Region "Is Always Flex Gust Checkbox"
    Public Property IsAlwaysFlexGust As New Units.Boolean(Me, "AFG", "Always Use Flexible Gust Factor", "Check to Always Use Flexible Gust Factor.", NameOf(IsAlwaysFlexGust))
#End Region
#Region "Taper Generate"
    Public ReadOnly Property Tapered As String
        Get
            Return "Create Taper"
        End Get
    End Property
    Public Property TaperedUI As New UIButton(Me, "Tapered", "Tapered", "Click to Generate a Tapered Chimney. The data for the tapered chimney are entered and then the elements are generated in the table below. This is a one time event, once the elements are generated then you make any changes to the data in the table below.", "TaperedUI") With {.Description = "Generate a Tapered Chimney", .ClickMethod = AddressOf TaperedClick}
    ''' <summary>
    ''' Validate runs afterwards because GenerateCone adds its segments with validation switched
    ''' off.
    ''' </summary>
    Private Sub TaperedClick()
        GenerateCone()
        Validate()
    End Sub
#End Region
#Region "Validate"
    Public Overrides ReadOnly Property UserInput As IEnumerable(Of IEntry)
        Get
            Return {HelpButtonUI, IsAlwaysFlexGust, TaperedUI}
        End Get
    End Property
    Public Overrides Sub Validate()
        ' This is a re-entrancy guard: the flag stays set while errors are cleared and
        ' notifications are raised, so handlers that call Validate again return at once. The flag
        ' is reset at the end.
        If Not DisableValidation Then
            DisableValidation = True
            ClearErrorsAll()
            If Not HasItems() Then AddError("SaveEnabled", "At least one Chimney is required.")
            ' Segments must be ordered with ElevTop descending, which is the order GenerateCone
            ' produces.
            ElevationHelper.ValidateElevationsDescending(Of ClsChimney)(Me, NameOf(ClsChimney.ElevTop))
            ValidateSubItems()
            ' Notifications are raised only after all errors are rebuilt, so bindings read the
            ' final save state.
            RaisePropertyChanged(NameOf(SaveEnabled))
            RaisePropertyChanged(NameOf(SaveToolTips))
            DisableValidation = False
        End If
    End Sub
#End Region
#Region "Help Output"
    Public Overloads Overrides ReadOnly Property Help(
                          Optional TOCLevel As Integer = 0,
                          Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection
        Get
            ' Help comes from a fresh segment, so it does not depend on the collection's contents.
            Return New ClsChimney().Help(TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property
#End Region
#Region "File IO"
    Public Sub FileIO(prefix As String) Implements IStructure.FileIO
        ' The name is appended to the caller's prefix, so "S_" becomes "S_Chimney_" when Name is
        ' "Chimney".
        prefix += $"{Name}_"
        IsAlwaysFlexGust.All.LineIO(prefix & "NumAlwaysFlexGust")
        ValretroFileIO.FileIOCollection(Me, prefix)
        ' When the read yields no segments, Defaults adds the standard segment and turns the
        ' checkbox back on.
        If Me.Count = 0 Then Defaults()
    End Sub
#End Region
#Region "Inputs Echo Report"
    Public Function InputEcho() As ClsOutput_Collection Implements IStructure.InputEcho
        ' These parallel lists hold one entry per segment, in collection order, and become the
        ' echo table's columns.
        Dim Output As New ClsOutput_Collection, ElevHi As New List(Of Double), ElevLow As New List(Of Double), Diameter As New List(Of Double), Shape As New List(Of Object), Width As New List(Of Double)
        For Each Item As ClsChimney In Me
            ElevHi.Add(Item.ElevTop)
            ElevLow.Add(Item.ElevBot)
            Diameter.Add(Item.Diameter.Feet.Value)
            Shape.Add(Item.Shape)
            Width.Add(Item.Width_Addl.Feet.Value)
        Next
        With New Add.ClsTableData(Me, 1, "Chimney")
            .Cols.AddDouble("Top Elev", , PublicUnits.Unit.Length.Ft_m_3places, ElevHi)
            .Cols.AddDouble("Bot Elev", , PublicUnits.Unit.Length.Ft_m_3places, ElevLow)
            .Cols.AddDouble("Diameter", , PublicUnits.Unit.Length.Ft_m_3places, Diameter)
            .Cols.AddCol("Shape", , PublicUnits.Unit.String, 2, , Shape)
            .Cols.AddDouble("Width_Addl", , PublicUnits.Unit.Length.Ft_m_3places, Width)
            Output.Add(.Output)
        End With
        Output.Add("h", "Overall height of structure above grade", Ht(), "ENGLISH", PublicUnits.Unit.Length.Ft_m_3places)
        Return Output
    End Function
#End Region
#Region "Ht, Shapes"
    Overrides Function Ht(Optional Output As ClsOutput_Collection = Nothing) As Double
        ' Takes the highest ElevTop, floored at 0, so an empty collection gives 0. Tops of 100 and
        ' 60 give 100.
        Ht = Me.MaxAtLeast(Function(x) x.ElevTop, 0)
        Output?.Add("h", "Overall height of structure above grade", Ht, "ENGLISH", PublicUnits.Unit.Length.Ft_m_3places)
    End Function
    Function Shapes() As IEnumerable(Of String)
        Return Me.Select(Function(x) x.Shape).Distinct
    End Function
#End Region
#Region "Panels & MWFRS Panels"
    Function Panels() As ClsPanel_Collection Implements IStructure.Panels
        Panels = New ClsPanel_Collection
        For Each Item As ClsChimney In Me
            ' R starts as half the diameter and is floored so the geometry never collapses to a
            ' point.
            Dim R As Double = Item.Diameter.Feet.Value.AtLeast(0.00001) / 2, NumSides As Integer, AngleRotate As Double, p1 As Double, p2 As Double
            Select Case Item.Shape
                Case "Square Wind Normal to Face", "Square Wind on Diagonal"
                    NumSides = 4
                    ' Dividing by 0.707 turns the half-width into the corner radius. For a
                    ' diameter of 10, R is about 7.07, p1 is 5 and p2 is 5, which gives a 10 by 10
                    ' square.
                    R /= 0.707
                Case "Hexagonal"
                    NumSides = 6
                Case "Octagonal"
                    NumSides = 8
                Case "Round Moderately Smooth", "Round Rough", "Round Very Rough"
                    ' Round shapes are drawn as 20-sided prisms. Any unlisted shape leaves
                    ' NumSides at 0, and the loop below then adds no panels for that segment.
                    NumSides = 20
            End Select
            AngleRotate = 360 / NumSides
            ' p1 is the distance from the axis to a flat face and p2 is half that face's width.
            ' For an octagon with a diameter of 10, R is 5, p1 is about 4.62 and p2 is about 1.91.
            p1 = R * Math.Cos(DegToRad(AngleRotate / 2))
            p2 = R * Math.Sin(DegToRad(AngleRotate / 2))
            Dim Panel As New ClsPanel("Chimney", "Trapezoid",
                                      New devDept.Geometry.Point3D(p1, -p2, Item.ElevBot),
                                      New devDept.Geometry.Point3D(p1, p2, Item.ElevBot),
                                      New devDept.Geometry.Point3D(p1, -p2, Item.ElevTop),
                                      New devDept.Geometry.Point3D(p1, p2, Item.ElevTop), "", "")
            ' The same panel is rotated one more step about Z on each pass. A clone is stored each
            ' time because Panel keeps changing, and after NumSides steps the faces close the full
            ' ring.
            For i = 1 To NumSides
                Panel.Rotate(devDept.Geometry.Vector3D.AxisZ, DegToRad(AngleRotate))
                Panels.Add(Panel.Clone)
            Next
        Next
    End Function

    Overrides Function PanelsMWFRS(ByVal WindDirection As String, BasePoint As devDept.Geometry.Point3D) As ClsPanel_Collection
        PanelsMWFRS = New ClsPanel_Collection
        Dim WindIsParToRidge As Boolean = Extensions.In(WindDirection, "Wind Dir 90 Deg", "Parallel to Ridge"), WindIs180 = Extensions.In(WindDirection, "Wind Dir 180 Deg")
        For Each Item As ClsChimney In Me
            ' Wind at 90 degrees or parallel to the ridge puts the panel along Y at x = 0; other
            ' directions put it along X. For a diameter of 6, the default gives a left corner at x
            ' = -3 and a right corner at x = 3, while 180 degrees swaps the two.
            Dim SetX As Double = If(WindIsParToRidge, 0, If(WindIs180, -1, 1) * Item.Diameter.Feet / 2), SetY As Double = If(WindIsParToRidge, Item.Diameter.Feet / 2, 0)
            Dim Panel As New ClsPanel With {
                    .PtLwrLeft = New devDept.Geometry.Point3D(-SetX, SetY, Item.ElevBot),
                    .PtLwrRight = New devDept.Geometry.Point3D(SetX, -SetY, Item.ElevBot),
                    .PtUprLeft = New devDept.Geometry.Point3D(-SetX, SetY, Item.ElevTop),
                    .PtUprRight = New devDept.Geometry.Point3D(SetX, -SetY, Item.ElevTop),
                    .Shape = "Trapezoid",
                    .Location = "Chimney"}
            ' Panels are built about the origin and then shifted by BasePoint.
            Panel.Move(BasePoint)
            PanelsMWFRS.Add(Panel)
        Next
    End Function
#End Region
#Region "Generate Cone"
    Public Sub GenerateCone()
        ' The form fills these lists, and entry i of each list describes the same segment.
        Dim ElevList As New List(Of Object), DiamList As New List(Of Object)
        With New WPFTapered
            .LaunchForm("Generate Conical Transition",
                 "Use this form to generate elements for a conical transition or a tapered pole.",
                 ElevList, DiamList)
            If .Saved Then
                Dim ShapeNew As String = "", WAddl As Double
                ' The new segments inherit the shape and additional width of the first existing
                ' segment. With no segments, they fall back to the moderately smooth round shape
                ' and zero width.
                If Me.Count > 0 Then
                    ShapeNew = Me(0).Shape
                    WAddl = Me(0).Width_Addl.Feet.Value
                Else
                    ShapeNew = "Round Moderately Smooth"
                    WAddl = 0
                End If
                If ElevList IsNot Nothing Then
                    Dim Eb As Double = 0
                    ' Existing segments are discarded and validation is paused while the stack is
                    ' rebuilt. TaperedClick validates afterwards.
                    Clear()
                    DisableValidation = True
                    For i = 0 To ElevList.Count - 1
                        Dim ChimneyNew As New ClsChimney
                        ' Each segment's bottom is the next listed elevation, and the last one
                        ' drops to grade. The elevations 100, 60 and 30 give the segments 100 to
                        ' 60, 60 to 30 and 30 to 0.
                        Eb = If(i < ElevList.Count - 1, ElevList(i + 1), 0)
                        ChimneyNew.ElevTop = ElevList(i)
                        ChimneyNew.ElevBot = Eb
                        With ChimneyNew
                            .Diameter.Feet.Value = DiamList(i)
                            .Shape = ShapeNew
                            .Width_Addl.Feet.Value = CType(Units.Length.From.Feet(WAddl), Parameter)
                        End With
                        Add(ChimneyNew)
                    Next
                    DisableValidation = False
                End If
            End If
        End With
    End Sub
#End Region
#Region "StructureElevList (for WindLoad Zoomable Graphic)"
    Public Function Struc_Elev_List() As IEnumerable(Of Double) Implements IStructure.Struc_Elev_List
        Return ValretroFileIO.ListElevationsFromRange(Me)
    End Function
#End Region
#Region "Diameter and Width to Wind"
    Function DiameterOfBase() As Double
        If Me.Count = 0 Then Return 0
        ' Uses the diameter of the segment with the lowest bottom elevation. An empty collection
        ' returned 0 just above.
        Return Me.OrderBy(Function(x) x.ElevBot).First.Diameter.Feet
    End Function
    Overrides Function B_WidthNormToWind(ByVal WindDirection As String) As Double
        ' The width both normal and parallel to the wind is the base diameter for every direction.
        B_WidthNormToWind = DiameterOfBase()
    End Function
    Overrides Function L_WidthParToWind(ByVal WindDirection As String) As Double
        L_WidthParToWind = DiameterOfBase()
    End Function
#End Region
#Region "INSERT ITEM"
    Protected Overrides Sub InsertItem(index As Integer, item As ClsChimney)
        ' A blank row, with top and diameter both zero, added to a non-empty collection becomes a
        ' copy of the last segment with its top moved to that segment's bottom. Its bottom stays
        ' the copied one, so it starts with zero height.
        If Me.Count > 0 AndAlso (item.ElevTop.IsMatch(0) And item.Diameter.Feet.Value.IsMatch(0)) Then
            item = Me.Last.Clone
            item.ElevTop = Me.Last.ElevBot
            item.Diameter.Feet.Value = Me.Last.Diameter.Feet
        End If
        MyBase.InsertItem(index, item)
    End Sub
#End Region
#Region "Structure Height above grade & Calculations"
    Overrides Function HtAboveGrade() As Units.Length
        ' Adds the reference base distance to the structure height and multiplies by 12, turning
        ' feet into inches. A height of 100 and a base distance of 5 give 1260.
        HtAboveGrade = New Units.Length(Me, "Ht", "Height above grade", , Sign.Pos, NameOf(HtAboveGrade)) With {.BaseOverrideGet = Function(x As ClsChimney_Collection) (x.Ht() + GlobalVars.RefElevs.Base_Dist) * 12, .SetDefaultFeetMeters = True}
    End Function
    Public Function Calculations() As ClsOutput_Collection
        Dim Output As New ClsOutput_Collection
        ' An empty collection yields an empty output.
        If HasItems() Then
            With New Add.ClsTableData(Me, 1, $"MWFRS Chimney {ASCE.Standard.WindLoadType} Loads", $"MWFRS Chimney {ASCE.Standard.WindLoadType} Pressures per {Ref.Ch29.Chimney.Ref}")
                .Cols.Add(New IEntry() {Props.ElevTopUI, Props.ElevBotUI, Props.ShapeUI, Props.Diameter, Props.HD_Ratio, Props.Kz, Props.Qz, Props.Dqz, Props.CfUI})
                Output.Add(.Output)
            End With
            ' The second table totals the face, extra and combined areas over all segments, and
            ' its top-elevation column carries the "Total" label.
            With New Add.ClsTableData(Me, 1, "", , , True)
                .Cols.Add(Props.ElevTopUI, "Total")
                .Cols.Add(Props.ElevBotUI)
                .Cols.Add(Props.Af, Me.Sum(Function(x) x.Af.SquareFeet.Value))
                .Cols.Add(Props.Ae, Me.Sum(Function(x) x.Ae.SquareFeet.Value))
                .Cols.Add(Props.Atot, Me.Sum(Function(x) x.Atot.SquareFeet.Value))
                .Cols.Add(Props.F)
                .Cols.Add(Props.Mgrade)
                .Notes.Add2Col(Props.ElevTopUI, Props.ElevBotUI, Props.Diameter, Props.ShapeUI, Props.HD_Ratio, Props.Kz, Props.Qz, Props.Dqz, Props.CfUI, Props.Af, Props.Ae, Props.Atot, Props.F, Props.Mgrade)
                Output.Add(.Output)
            End With
        End If
        Calculations = Output
    End Function
#End Region
End Class

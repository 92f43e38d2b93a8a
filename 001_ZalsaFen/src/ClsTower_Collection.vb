' Models a lattice tower as an ordered stack of tapered segments and derives the data other code
' needs from them: input tables, height, governing width, wind panels and drawing dimensions.
' Segments are listed top to bottom, and Validate keeps the stack continuous by setting each
' segment's top elevation to the bottom elevation of the one above. Several results assume that
' order. DimensionsEntities compares each segment with the next, and InsertItem extends the stack
' from the last segment. FileIO and the parameterless constructor both leave at least one segment
' in the collection.
Imports MathNet.Numerics
Imports ZalsaDex
Imports ZalsaDex.Reports.Add
Imports System.CodeDom
Imports System.Windows
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Translators
Imports devDept.Geometry
<Serializable()>
Public Class ClsTower_Collection : Inherits ClsStructureCollectionBase(Of ClsTower) : Implements IUserInputs, IStructure

    ''' <summary>
    ''' The new collection starts with one default segment, so the editor and later calculations
    ''' always have a tower to work with.
    ''' </summary>
    Public Sub New()
        Name = "Trussed Tower"
        TTip = ValretroFunctions.MultiLine({"An lattice frame tower that could be either square or triangular, or comprised of round or rectangular shapes.  "})
        GridSelectItem = New GridSelectImageSettings With {.Text = Name, .ToolTip = TTip, .ImageSource = "/Resources/General/Wizard/Structures/TrussedTower.png"}
        Header = Name
        Defaults()
    End Sub

    ''' <summary>
    ''' This constructor does not call Defaults, so the collection holds only the segment built from
    ''' the arguments.
    ''' </summary>
    Public Sub New(_Elev_Top As Double, _Elev_Bot As Double, _SolidityRatio As Double, _TopWidth As Double, _BotWidth As Double, _Geometry As String, _Shape As String)
        Add(New ClsTower(_Elev_Top, _Elev_Bot, _SolidityRatio, _TopWidth, _BotWidth, _Geometry, _Shape))
    End Sub

    Private Sub Defaults()
        ' The default segment is triangular, runs from elevation 100 down to 0, tapers from a
        ' width of 3 at the top to 6 at the base, and has a solidity ratio of 0.4.
        Add(New ClsTower(100, 0, 0.4, 3, 6, "Triangular", "FLAT"))
    End Sub

    ''' <summary>
    ''' Error state is rebuilt from scratch on each call, and the save bindings are refreshed on
    ''' both exit paths so the UI reflects the new state.
    ''' </summary>
    Public Overrides Sub Validate()
        ClearErrorsAll()
        ClearSubCollectionErrorsAll()

        If Not Me.HasItems() Then AddError("SaveEnabled", "At least one Trussed Tower is required.", "")
        ' Only the first segment has a free top elevation; each segment below it takes its top
        ' from the segment above.
        If Me.HasItems() Then Item(0).TopElevEnable = True
        If Count <= 1 Then
            RaisePropertyChanged("SaveEnabled")
            RaisePropertyChanged("SaveToolTips")
            Exit Sub
        End If
        ' For example, with segment 0 spanning 100 to 60, segment 1 is locked to a top of 60
        ' whatever was typed, and then its own checks run.
        For i = 1 To Count - 1
            Item(i).TopElevEnable = False
            Item(i).TopElev = Item(i - 1).ElevBot
            Item(i).ValidateMicro()
        Next

        RaisePropertyChanged("SaveEnabled")
        RaisePropertyChanged("SaveToolTips")

    End Sub

    Public Overrides ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional ByVal HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection
        Get
            ' Help text does not depend on the collection's contents, so a blank segment supplies
            ' it.
            Return New ClsTower().Help(TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

    Sub FileIO(prefix As String) Implements IStructure.FileIO
        ' Segments are saved or loaded under keys built from the prefix plus "Tower_".
        FileIOCollection(Me, prefix + "Tower_", "Num", "_", 0)
        ' If loading produced no segments, the default segment is put back so later code never
        ' sees an empty tower.
        If Count = 0 Then Defaults()
    End Sub

    Public Function InputEcho() As ClsOutput_Collection Implements IStructure.InputEcho
        ' Each list is one column, and position i in every list holds segment i, so the table
        ' shows one row per segment.
        Dim TopElev As New List(Of Object), ElevBot As New List(Of Object), Solidity As New List(Of Object)
        Dim TowerWidth As New List(Of Object), BotWidth As New List(Of Object), Geometry As New List(Of Object), Shape As New List(Of Object)

        For Each item As ClsTower In Me
            TopElev.Add(item.TopElev)
            ElevBot.Add(item.ElevBot)
            Solidity.Add(item.SolidityRatio.Places4.Value)
            TowerWidth.Add(item.TopWidth.Feet.Value)
            BotWidth.Add(item.BotWidth.Feet.Value)
            Geometry.Add(item.Geometry)
            Shape.Add(item.Shape)
        Next

        Dim data As New ClsTableData(Me, 1, "Trussed Towers", Nothing, "", False, True, True)
        data.Cols.AddCol("Top", "Elevation", PublicUnits.Unit.Length.Ft_m_3places, 2, 1, TopElev)
        data.Cols.AddCol("Bottom", "Elevation", PublicUnits.Unit.Length.Ft_m_3places, 2, 1, ElevBot)
        data.Cols.AddCol("Solidity", "Ratio", PublicUnits.Unit.None.Places3, 2, 1, Solidity)
        data.Cols.AddCol("Top", "Width", PublicUnits.Unit.Length.Ft_m_3places, 2, 1, TowerWidth)
        data.Cols.AddCol("Bottom", "Width", PublicUnits.Unit.Length.Ft_m_3places, 2, 1, BotWidth)
        data.Cols.AddCol("Geometry", "", PublicUnits.Unit.String, 2, 1, Geometry)
        data.Cols.AddCol("Member", "Shape", PublicUnits.Unit.String, 2, 1, Shape)
        Return data.Output(Nothing, True)
    End Function

    Public Function IsRound() As Boolean
        ' The result is True as soon as any one segment uses round members, even if the others are
        ' rectangular.
        Return Me.Any(Function(tower) tower.Shape = "Round")
    End Function

    Public Function IsSquare() As Boolean
        ' The result is True if any one segment has a square plan.
        Return Me.Any(Function(tower) tower.Geometry = "Square")
    End Function

    ''' <summary>
    ''' Ratios above 1 are clamped to 1. The message is shown once per call, however many segments
    ''' needed clamping, and not at all during batch runs.
    ''' </summary>
    Sub CheckSolidity()
        Dim Err As Boolean = False
        For Each item As ClsTower In Me
            If item.SolidityRatio.Places4 > 1 Then
                If Err = False Then
                    If Not IsBatchProcess() Then ValretroBox.Show("Error, the solidity ration was entered as > 1, which is impossible.  It has been changed to 1.0", "", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
                    Err = True
                End If
                item.SolidityRatio.Places4.Value = 1
            End If
        Next
    End Sub

    Overrides Function Ht(Optional Output As ClsOutput_Collection = Nothing) As Double
        ' The overall height is the largest top elevation, with 0 passed to MaxAtLeast as its
        ' second argument.
        Dim H As Double = Me.MaxAtLeast(Function(x) x.TopElev, 0)
        If Output IsNot Nothing Then Output.Add("h", "Overall height of structure above grade", H, "ENGLISH", PublicUnits.Unit.Length.Ft_m_3places)
        Return H
    End Function

    Public Overrides Function HtAboveGrade() As Units.Length
        ' The getter recomputes the height from the collection on each read. It adds the reference
        ' base distance and multiplies by 12; for example, Ht 100 and Base_Dist 5 give 1260.
        Dim Ht As New Units.Length(Me, "Ht", "Height above grade", Nothing, 0, "HtAboveGrade") With {.BaseOverrideGet = Function(a)
                                                                                                                             Return (CType(a, ClsTower_Collection).Ht() + GlobalVars.RefElevs.Base_Dist) * 12
                                                                                                                         End Function}
        Ht.SetDefaultFeetMeters = True
        Return Ht
    End Function

    ''' <summary>
    ''' One Panel object is reused for every face. Each face is added as a clone because the same
    ''' object is rotated right after it is stored.
    ''' </summary>
    Function Panels() As ClsPanel_Collection Implements IStructure.Panels
        Dim PanelList As New ClsPanel_Collection
        Dim Panel As New ClsPanel
        For Each item As ClsTower In Me
            Select Case item.Geometry
                ' The square face lies at x equal to half the width and spans ±half the width in
                ' y. Three quarter-turns about Z produce the other three faces, four in all.
                Case "Square"
                    Panel.PtLwrLeft = New devDept.Geometry.Point3D(item.BotWidth.Feet / 2, -item.BotWidth.Feet / 2, item.ElevBot)
                    Panel.PtLwrRight = New devDept.Geometry.Point3D(item.BotWidth.Feet / 2, item.BotWidth.Feet / 2, item.ElevBot)
                    Panel.PtUprLeft = New devDept.Geometry.Point3D(item.TopWidth.Feet / 2, -item.TopWidth.Feet / 2, item.TopElev)
                    Panel.PtUprRight = New devDept.Geometry.Point3D(item.TopWidth.Feet / 2, item.TopWidth.Feet / 2, item.TopElev)
                    Panel.Shape = "Trapezoid"
                    Panel.Location = "Trussed Tower"
                    Panel.Desc = "Tower"
                    PanelList.Add(Panel.Clone)
                    Panel.Rotate(devDept.Geometry.Vector3D.AxisZ, Math.PI / 2, Nothing)
                    PanelList.Add(Panel.Clone)
                    Panel.Rotate(devDept.Geometry.Vector3D.AxisZ, Math.PI / 2, Nothing)
                    PanelList.Add(Panel.Clone)
                    Panel.Rotate(devDept.Geometry.Vector3D.AxisZ, Math.PI / 2, Nothing)
                    PanelList.Add(Panel.Clone)
                Case "Triangular"
                    ' Width·cos30°/3 is the distance from the centroid of an equilateral triangle
                    ' to a side. For a width of 6 it is about 1.732, which places the face at that
                    ' x.
                    Dim BotR As Double = item.BotWidth.Feet * Math.Cos(DegToRad(30)) / 3
                    Dim TopR As Double = item.TopWidth.Feet * Math.Cos(DegToRad(30)) / 3
                    Panel.PtLwrLeft = New devDept.Geometry.Point3D(BotR, -item.BotWidth.Feet / 2, item.ElevBot)
                    Panel.PtLwrRight = New devDept.Geometry.Point3D(BotR, item.BotWidth.Feet / 2, item.ElevBot)
                    Panel.PtUprLeft = New devDept.Geometry.Point3D(TopR, -item.TopWidth.Feet / 2, item.TopElev)
                    Panel.PtUprRight = New devDept.Geometry.Point3D(TopR, item.TopWidth.Feet / 2, item.TopElev)
                    Panel.Shape = "Trapezoid"
                    Panel.Location = "Trussed Tower"
                    Panel.Desc = "Tower"
                    PanelList.Add(Panel.Clone)
                    ' Two 120° turns give the other two faces. Geometries other than Square and
                    ' Triangular add no panels.
                    Panel.Rotate(devDept.Geometry.Vector3D.AxisZ, 2 * Math.PI / 3, Nothing)
                    PanelList.Add(Panel.Clone)
                    Panel.Rotate(devDept.Geometry.Vector3D.AxisZ, 2 * Math.PI / 3, Nothing)
                    PanelList.Add(Panel.Clone)

            End Select
        Next
        Return PanelList
    End Function

    ''' <summary>
    ''' Dimensions are produced for every segment: a height on its side, the top width of the first
    ''' segment, and the bottom width of the last. Each joint between consecutive segments is
    ''' labelled according to the rule below.
    ''' </summary>
    Public Overrides Function DimensionsEntities(TextSize As Double) As EntityList
        Dim list As New devDept.Eyeshot.EntityList
        Dim l = Me.ToList()

        For i = 0 To l.Count - 1
            Dim item = l(i)
            Dim IsLastItem As Boolean = (i = l.Count - 1)
            ' The height dimension is offset by minus the sum of the two widths, which keeps it
            ' clear of the tower outline.
            list.Add(DimensionVertical.Create(Plane.ZY, New devDept.Geometry.Point3D(0, 0, item.TopElev), New devDept.Geometry.Point3D(0, 0, item.ElevBot),
                                item.TopElev - item.ElevBot, PublicUnits.Unit.Length.Ft_m_4places, "Height", Nothing,
                                TextSize, -item.BotWidth.Feet - item.TopWidth.Feet, True, True), "Dimensions")

            If item.IsFirstItem Then list.Add(DimensionVertical.Create(Plane.XY, New devDept.Geometry.Point3D(0, item.TopWidth.Feet / 2, item.TopElev), New devDept.Geometry.Point3D(0, -item.TopWidth.Feet / 2, item.TopElev),
                            item.TopWidth.Feet, PublicUnits.Unit.Length.Ft_m_4places, "Width", Nothing,
                            TextSize, item.TopWidth.Feet, True, True), "Dimensions")

            If IsLastItem Then list.Add(DimensionVertical.Create(Plane.XY, New devDept.Geometry.Point3D(0, item.BotWidth.Feet / 2, item.ElevBot), New devDept.Geometry.Point3D(0, -item.BotWidth.Feet / 2, item.ElevBot),
                            item.BotWidth.Feet, PublicUnits.Unit.Length.Ft_m_4places, "Width", Nothing,
                            TextSize, item.TopWidth.Feet, True, True), "Dimensions")

            ' Where two segments meet at the same elevation but with different widths, both widths
            ' at the joint are drawn. Otherwise only the next segment's top width is shown,
            ' labelled "Width". The elevations are compared exactly, and Validate makes them
            ' equal.
            If i + 1 < l.Count AndAlso item.ElevBot = l(i + 1).TopElev AndAlso item.BotWidth.Feet <> l(i + 1).TopWidth.Feet Then
                list.Add(DimensionVertical.Create(Plane.XY, New devDept.Geometry.Point3D(0, item.BotWidth.Feet / 2, item.ElevBot), New devDept.Geometry.Point3D(0, -item.BotWidth.Feet / 2, item.ElevBot),
                            item.BotWidth.Feet, PublicUnits.Unit.Length.Ft_m_4places, "Bot Width", Nothing,
                            TextSize, item.TopWidth.Feet, True, True), "Dimensions")
                list.Add(DimensionVertical.Create(Plane.XY, New devDept.Geometry.Point3D(0, l(i + 1).TopWidth.Feet / 2, l(i + 1).TopElev), New devDept.Geometry.Point3D(0, -l(i + 1).TopWidth.Feet / 2, l(i + 1).TopElev),
                            l(i + 1).TopWidth.Feet, PublicUnits.Unit.Length.Ft_m_4places, "Top Width", Nothing,
                    TextSize, item.BotWidth.Feet, True, True), "Dimensions")
            ElseIf i + 1 < l.Count Then
                list.Add(DimensionVertical.Create(Plane.XY, New devDept.Geometry.Point3D(0, l(i + 1).TopWidth.Feet / 2, l(i + 1).TopElev), New devDept.Geometry.Point3D(0, -l(i + 1).TopWidth.Feet / 2, l(i + 1).TopElev),
                l(i + 1).TopWidth.Feet, PublicUnits.Unit.Length.Ft_m_4places, "Width", Nothing,
                        TextSize, item.BotWidth.Feet, True, True), "Dimensions")
            End If

        Next

        Return list
    End Function

    ''' <summary>
    ''' Returns the bottom width of the segment with the lowest bottom elevation. On a tie the first
    ''' such segment wins, and an empty collection gives 0.
    ''' </summary>
    Private Function Least_Width() As Double
        Dim LeastElev As Double = 9.0E+99
        Dim Least_Width_at_Least_Elev As Double
        For Each Tower In Me
            If Tower.ElevBot < LeastElev Then
                LeastElev = Tower.ElevBot
                Least_Width_at_Least_Elev = Tower.BotWidth.Feet
            End If
        Next

        Least_Width = Least_Width_at_Least_Elev
    End Function

    ''' <summary>
    ''' Takes the largest of every top and bottom width. For example, segments 3→6 and 6→8 give 8.
    ''' An empty collection gives 0.
    ''' </summary>
    Private Function Max_Width() As Double
        Max_Width = 0
        For Each Tower In Me
            Max_Width = New Double() {Max_Width, Tower.TopWidth.Feet, Tower.BotWidth.Feet}.Max()
        Next
    End Function

    Function Struc_Elev_List() As IEnumerable(Of Double) Implements IStructure.Struc_Elev_List
        'this function lists all elevations of important horizontal members as well as wind points
        Return ListElevationsFromRange(Me, False)
    End Function

    ''' <summary>
    ''' The largest width is returned for every wind direction.
    ''' </summary>
    Public Overrides Function B_WidthNormToWind(WindDirection As String) As Double
        Return Max_Width()
    End Function

    ''' <summary>
    ''' This matches B_WidthNormToWind, so the plan is treated as equal in both directions.
    ''' </summary>
    Public Overrides Function L_WidthParToWind(WindDirection As String) As Double
        Return Max_Width()
    End Function

    Protected Overrides Sub InsertItem(index As Integer, item As ClsTower)
        'if you click add, it will copy the last entry.
        If Count > 0 AndAlso (IsMatch(item.TopElev, 0, 0.01) And IsMatch(item.TopWidth.Feet, 0, 0.01)) Then
            item = Items.Last.Clone
            ' The new segment continues from the last one, using its bottom elevation and its
            ' bottom width for both ends. Its bottom elevation is cloned from the last segment, so
            ' it starts with zero height until it is edited.
            item.TopElev = Items.Last.ElevBot
            item.TopWidth.Feet.Value = Items.Last.BotWidth.Feet
            item.BotWidth.Feet.Value = item.TopWidth.Feet
            item.SolidityRatio.Places4.Value = Items.Last.SolidityRatio.Places4
            item.Geometry = Items.Last.Geometry
            item.Shape = Items.Last.Shape
        End If
        MyBase.InsertItem(index, item)
    End Sub

End Class

Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry
<Serializable> Partial Public Class ElevationEntities
    Inherits List(Of ElevationEntity)
    ''' <summary>
    ''' Add ElevationEntity based on Elevation. If Elevation already exists add Components to ElevationEntity else add new ElevationEntity
    ''' </summary>
    ''' <param name="ElevationEntity"></param>
    Public Sub AddUnique(ElevationEntity As ElevationEntity)
        ' A match within 0.01 keeps the existing item's elevation and layer; only the incoming
        ' components are carried over.
        Dim item As ElevationEntity = Me.FirstOrDefault(Function(e) e.Elevation.IsEqual(ElevationEntity.Elevation, 0.01))

        If item IsNot Nothing Then
            For Each Component As String In ElevationEntity.Components
                Dim i = ElevationEntity.Components.IndexOf(Component)
                ' Skipping names already present keeps each component once, in first-seen order.
                If Not item.Components.Contains(Component) Then item.Components.Add(Component)
            Next
        Else
            Me.Add(ElevationEntity)
        End If
    End Sub
    Public Sub AddUnique(ElevationEntities As ElevationEntities)
        If Not ElevationEntities.HasItems Then Exit Sub
        For Each ElevationEntity As ElevationEntity In ElevationEntities
            Me.AddUnique(ElevationEntity)
        Next
    End Sub
    Public Sub SortByElevationDescending()
        ' The comparer is reversed, so the highest elevation comes first.
        Me.Sort(Function(x, y) y.Elevation.CompareTo(x.Elevation))
    End Sub
    Private Sub CalculateDistanceBelow()
        SortByElevationDescending()
        ' DistanceBelow is the gap to the next lower entry. For example, 100, 98 and 97.5 give 2,
        ' 0.5 and 0, since the lowest entry has nothing below it.
        For i As Integer = 0 To Me.Count - 1
            If i = Me.Count - 1 Then
                Me(i).DistanceBelow = 0
            Else
                Me(i).DistanceBelow = Me(i).Elevation - Me(i + 1).Elevation
            End If
        Next
    End Sub
    ''' <summary>
    ''' A little more than one text size
    ''' </summary>
    ''' <returns></returns>
    Private ReadOnly Property MinSpacing As Double
        Get
            ' With no viewer, spacing falls back to 1.0.
            If Eyeshot3D Is Nothing Then Return 1.0 ' If using in a report, then returns inches, not used for drawing
            Return Eyeshot3D.TextSize * 1.05
        End Get
    End Property
    Private Function GetClusters() As List(Of ElevationEntities)
        'Elevations must be sorted and distance below calculated
        CalculateDistanceBelow()

        Dim Clusters As New List(Of ElevationEntities)

        Dim Cluster As New ElevationEntities

        For I As Integer = 0 To Me.Count - 1
            Cluster.AddUnique(Me(I).Clone)
            ' A cluster closes at a gap of at least MinSpacing or at the last entry. With
            ' MinSpacing 1.05, elevations 100, 99.5 and 97 have gaps of 0.5 and 2.5, so they split
            ' into {100, 99.5} and {97}.
            If I = Me.Count - 1 OrElse Me(I).DistanceBelow >= MinSpacing Then
                Clusters.Add(Cluster)
                Cluster = New ElevationEntities
            End If
        Next

        Return Clusters
    End Function
    Private Sub CalculateAdjustments(Clusters As List(Of ElevationEntities))
        For Each Cluster As ElevationEntities In Clusters
            Select Case Cluster.Count
                Case 0
                    Continue For
                Case 1
                    ' A lone entry needs no shift.
                    Cluster(0).ElevationAdjustment = 0
                Case 2
                    ' For example, with a gap of 0.5 and MinSpacing 1.05, the space needed is
                    ' 0.55, so the labels move +0.525 and -0.525, ending 1.05 apart.
                    Dim SpaceNeeded As Double = MinSpacing - (Cluster(0).Elevation - Cluster(1).Elevation)
                    If SpaceNeeded > 0 Then
                        Cluster(0).ElevationAdjustment = MinSpacing / 2
                        Cluster(1).ElevationAdjustment = -MinSpacing / 2
                    Else
                        Cluster(0).ElevationAdjustment = 0
                        Cluster(1).ElevationAdjustment = 0
                    End If
                Case Else
                    For I As Integer = 0 To Cluster.Count - 1
                        ' The / operator gives a Double, so even counts get a half-step median.
                        ' With 4 entries the median is 1.5, giving offsets of 1.5, 0.5, -0.5 and
                        ' -1.5 times MinSpacing. Each offset is added to the entry's own
                        ' elevation.
                        Dim MedianIndex = (Cluster.Count - 1) / 2
                        Dim Adjustment = (MedianIndex - I) * MinSpacing
                        Cluster(I).ElevationAdjustment = Adjustment
                    Next
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Both are set by Entities and read by ElevationLabel and MinSpacing.
    ''' </summary>
    Private Property Eyeshot3D As UCEyeshot3D
    Private Property Riser As ClsRiser
    Public Function AppendStrings(strings As List(Of String)) As String
        Dim nonEmptyComponents = strings.Where(Function(str) Not String.IsNullOrWhiteSpace(str))

        ' An empty or all-blank list yields "", so no empty brackets appear.
        If nonEmptyComponents Is Nothing OrElse nonEmptyComponents.Count = 0 Then Return ""

        Dim joinedComponents As String = String.Join(", ", nonEmptyComponents)

        ' For example, {"A", "", "B"} gives "(A, B)".
        Return $"({joinedComponents})"
    End Function
    Public Function Entities(_Eyeshot3D As UCEyeshot3D, _Riser As ClsRiser, emptyLayer As Boolean) As EntityList
        Me.Eyeshot3D = _Eyeshot3D
        Riser = _Riser
        'Adjust Elevations
        Dim Clusters = GetClusters()
        ' Offsets are written onto the cluster entries, which are the ones labelled below.
        CalculateAdjustments(Clusters)
        'Create ElevEntities
        Dim ElevationEntitiesByLayer As New Dictionary(Of String, ElevationEntities)

        For Each Cluster In Clusters
            For Each ElevationEntity In Cluster
                ' Grouping by layer lets each layer be drawn once with all its labels.
                If ElevationEntitiesByLayer.ContainsKey(ElevationEntity.Layer) Then
                    ElevationEntitiesByLayer(ElevationEntity.Layer).Add(ElevationEntity)
                Else
                    ElevationEntitiesByLayer.Add(ElevationEntity.Layer, New ElevationEntities From {ElevationEntity})
                End If
            Next
        Next

        Dim ElevEntity As New EntityList

        For Each Layer As String In ElevationEntitiesByLayer.Keys
            Dim Ents As New EntityList
            For Each ElevEnt In ElevationEntitiesByLayer(Layer)
                Ents.AddRange(ElevationLabel(ElevEnt), Layer)
            Next
            ' Drawing happens only when a viewer was passed, but the entities are returned either
            ' way.
            If Eyeshot3D IsNot Nothing Then Eyeshot_Methods.LayerDraw(Eyeshot3D.VPDesign, Layer, Ents, emptyLayer, True)
            ElevEntity.AddRange(Ents)
        Next
        Return ElevEntity
    End Function
    Private Function ElevationLabel(ElevationEntity As ElevationEntity) As EntityList
        Dim Ents As New EntityList
        With ElevationEntity
            ' A NaN elevation yields an empty list, so that entry draws nothing.
            If Double.IsNaN(.Elevation) Then Return Ents
            Dim LabelLine1 As String = $"Elev {PublicUnits.Unit.Elevation.Flex3.SendStrToForm(.Elevation, True, True)} {AppendStrings(.Components)}"
            ' The leader starts 0.25 beyond half the riser's outside diameter at this elevation.
            Dim Diameter As Double = Riser.Dims.FindOD(ElevationEntity.Elevation, 0).Feet.Value
            ' A fresh viewer is made when none exists so that TextSize and LocElev can be read.
            If Eyeshot3D Is Nothing Then Eyeshot3D = New UCEyeshot3D
            ' With no offset, one straight leader runs to LocElev and the text sits at the true
            ' elevation.
            If .ElevationAdjustment.IsZero(0.0001) Then
                Ents.Add(New Line(Diameter / 2 + 0.25, .Elevation + RefElevs.Elev_Adj(), 0, Eyeshot3D?.LocElev, .Elevation + RefElevs.Elev_Adj(), 0), .Layer)
                Ents.Add(New Text(Plane.XY, LabelLine1, Eyeshot3D.TextSize, Text.alignmentType.MiddleLeft) With {.InsertionPoint = New Point3D(Eyeshot3D.LocElev, ElevationEntity.Elevation + RefElevs.Elev_Adj(), 0)}, .Layer)
            Else
                ' With an offset, the leader is a dogleg: flat to 0.8 LocElev, sloped to the
                ' shifted height by 0.9 LocElev, then flat to LocElev, where the text sits.
                Ents.Add(New Line(Diameter / 2 + 0.25, .Elevation + RefElevs.Elev_Adj(), 0, 0.8 * Eyeshot3D.LocElev, .Elevation + RefElevs.Elev_Adj(), 0), .Layer)
                Ents.Add(New Line(0.8 * Eyeshot3D.LocElev, .Elevation + RefElevs.Elev_Adj(), 0, 0.9 * Eyeshot3D.LocElev, .Elevation + RefElevs.Elev_Adj() + .ElevationAdjustment, 0), .Layer)
                Ents.Add(New Line(0.9 * Eyeshot3D.LocElev, .Elevation + RefElevs.Elev_Adj() + .ElevationAdjustment, 0, 1.0 * Eyeshot3D.LocElev, .Elevation + RefElevs.Elev_Adj() + .ElevationAdjustment, 0), .Layer)
                Ents.Add(New Text(Plane.XY, LabelLine1, Eyeshot3D.TextSize, Text.alignmentType.MiddleLeft) With {.InsertionPoint = New Point3D(Eyeshot3D.LocElev, ElevationEntity.Elevation + RefElevs.Elev_Adj() + ElevationEntity.ElevationAdjustment, 0)}, .Layer)
            End If
        End With
        Return Ents
    End Function
End Class

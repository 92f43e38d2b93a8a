Imports devDept.Geometry
Imports ZalsaDex

''' <summary>
''' Panel edges of one building for a single wind direction. Every collection derived from it is
''' created with the same WindVector.
''' </summary>
<Serializable()> Public Class ClsPanelEdgeCollection
	Inherits List(Of ClsPanelEdge)

	Public WindVector As Vector3D

	Public Sub New()
	End Sub

	Public Sub New(_WindVector As Vector3D)
		WindVector = _WindVector
	End Sub

	Public Sub New(List As IEnumerable(Of ClsPanelEdge), _WindVector As Vector3D)
		WindVector = _WindVector
		For Each Edge In List
			Add(Edge.PointStart, Edge.PointEnd, Edge.Component)
		Next
	End Sub

	Public Overloads Sub Add(_PointStart As Point3D, _PointEnd As Point3D, _Component As String)
		Add(New ClsPanelEdge(_PointStart, _PointEnd, _Component))
	End Sub

	Public Sub AddUnique(NewEdge As ClsPanelEdge)
		If Count.IsZero Then
			Add(NewEdge)
			Exit Sub
		End If
		If Not ContainsEdge(NewEdge) Then Add(NewEdge)
	End Sub

	Public Function Filter(MWFRSComponents As IEnumerable(Of String)) As ClsPanelEdgeCollection
		Dim FilteredList As New ClsPanelEdgeCollection(WindVector)
		FilteredList.AddRange(From Edge In Me Where Edge.Component.In(MWFRSComponents))
		Return FilteredList
	End Function

	Private Function EdgesWalls() As ClsPanelEdgeCollection
		Return Filter({"Wall"})
	End Function

	Private Function EdgesRoof() As ClsPanelEdgeCollection
		Return Filter({"Roof", "Overhang"})
	End Function

	Private Function ExtremesWalls() As ClsEdgeExtremes
		Return New ClsEdgeExtremes(EdgesWalls)
	End Function

	Private Function ExtremesRoof() As ClsEdgeExtremes
		Return New ClsEdgeExtremes(EdgesRoof)
	End Function



	Public Function Ridges() As ClsPanelEdgeCollection
		Dim Extremes = ExtremesRoof()
		Dim FilteredList As New ClsPanelEdgeCollection(WindVector)
		' Ridges are horizontal edges at the roof's highest Z, within 0.01. Candidates come from
		' all edges, but the height comes from roof and overhang edges only.
		FilteredList.AddRange(From Edge In Me Where Edge.IsHorizontal AndAlso (Edge.ZMax.IsEqual(Extremes.ZMaxDimension, 0.01)))
		Return FilteredList.Clean
	End Function

	Public Function RidgeVector() As Vector3D
		Dim V As Vector3D = New Vector3D(Ridges.First.PointStart, Ridges.First.PointEnd)
		V.Normalize()
		Return V
	End Function

	Private Function WindwardEdgeDimension() As Double
		' Only the four axis-aligned unit vectors are recognised. Any other wind direction returns
		' 0, so distances are then measured from the origin.
		Select Case WindVector
			Case New Vector3D(1, 0, 0) : Return ExtremesRoof().XMinDimension
			Case New Vector3D(-1, 0, 0) : Return ExtremesRoof().XMaxDimension
			Case New Vector3D(0, 1, 0) : Return ExtremesRoof().YMinDimension
			Case New Vector3D(0, -1, 0) : Return ExtremesRoof().YMaxDimension
		End Select
		Return 0
	End Function

	Private Function RidgeEdges() As ClsPanelEdgeCollection
		Dim ListRidgeEdges As New ClsPanelEdgeCollection(WindVector)
		' Horizontal roof edges lying across the wind mark the points where the profile along the
		' wind changes.
		ListRidgeEdges.AddRange(From Edge In EdgesRoof() Where Edge.IsHorizontal AndAlso Edge.IsNormalToWind(WindVector))
		Return ListRidgeEdges.RemoveDuplicates
	End Function

	Public Function RoofDefinitions() As ClsRoofDefinitionCollection
		Dim RoofDefList As New ClsRoofDefinitionCollection
		Dim RidgeEdgesList = RidgeEdges()
		Dim WindwardDimension = WindwardEdgeDimension()
		For Each RoofEdge In RidgeEdgesList
			' Projects the start point onto the wind axis. Because the components are taken as
			' absolute values, one formula serves both wind senses. Example: wind (-1,0,0), start
			' X = 12, roof XMax = 20 gives |12 - 20| = 8.
			Dim DistanceFromWindward = RoofEdge.PointStart.X * WindVector.X.Abs + RoofEdge.PointStart.Y * WindVector.Y.Abs
			DistanceFromWindward = (DistanceFromWindward - WindwardDimension).Abs
			RoofDefList.Add(DistanceFromWindward, RoofEdge.ZMax, RoofEdge.Component)
		Next
		' The result is sorted by distance, with points that add no slope or component change
		' dropped.
		Return RoofDefList.RemoveRedundant()
	End Function

	Public Function Cp_Roof(WindVector As Vector3D, determineRoofCpNormRidge As EnclosedRoofDelegate.DelegateDetermineRoofCpNormRidge _
							, determineRoofCpParRidge As EnclosedRoofDelegate.DelegateDetermineRoofCpParRidge) As ClsCp_Roof_Collection
		Vector3D.Dot(WindVector, RidgeVector).IsZero(0.0001)

		Dim CpRoofCol As New ClsCp_Roof_Collection
		Ridges()
		For Each FaceRoof In EdgesRoof()            'Calcul pour chaque portion de toit
			Dim CpExt As New ClsCp_Roof
			CpRoofCol.Add(CpExt)
		Next

		Return CpRoofCol
	End Function

	Private Function ContainsEdge(NewEdge As ClsPanelEdge) As Boolean
		Dim Found As Boolean = False
		For Each Edge In Me
			If Not Edge.IsDuplicate(NewEdge) Then Continue For
			Found = True
			Exit For
		Next
		Return Found
	End Function

	Private Function RemoveDuplicates() As ClsPanelEdgeCollection
		Dim CleanedList As New ClsPanelEdgeCollection(WindVector)
		For Each Edge In Me
			CleanedList.AddUnique(Edge.Clone)
		Next
		Return CleanedList
	End Function

	Public Function Clean() As ClsPanelEdgeCollection
		Dim CleanedList = RemoveDuplicates()                        'List with only Unique edges
		' Seeds the result with the first unique edge. An empty collection of unique edges fails
		' here.
		Dim ListWithLinkedEdgesMerged As New ClsPanelEdgeCollection(WindVector) From {CleanedList(0)}
		Dim MergedWasCalled As Boolean = False
		Do
			MergedWasCalled = False
			For Each EdgeA In CleanedList                           'Take each edge of the original list
				For Each EdgeB In ListWithLinkedEdgesMerged         'Check it against edges that are already in the list (which may have been merged already). First iteration is an edge with itself, always successful straight forward
					Dim IndexA = CleanedList.IndexOf(EdgeA)         'Get
					Dim Merged = EdgeB.Merge(EdgeA)                 'Try to merge the two edges
					If Merged IsNot Nothing AndAlso Not ListWithLinkedEdgesMerged.ContainsEdge(Merged) Then    'If they could be merged and the new edge is not already in the E list
						' CleanedList is the list being enumerated, so the pass must stop right
						' after the removal. The outer loop restarts until a full pass removes
						' nothing.
						ListWithLinkedEdgesMerged(ListWithLinkedEdgesMerged.IndexOf(EdgeB)) = Merged
						CleanedList.RemoveAt(IndexA)                'Yes, then remove the corresponding edge (edge A has now been replaced by the merge of A and B)
						MergedWasCalled = True
						Exit For
					End If
				Next
				If MergedWasCalled Then Exit For                    'If a merge was done (EdgeA and EdgeB)
				' Edges that merged with nothing are kept as they are, once each.
				If Not ListWithLinkedEdgesMerged.ContainsEdge(EdgeA) Then ListWithLinkedEdgesMerged.Add(EdgeA)
			Next
		Loop While MergedWasCalled                                  'Redo the loop untill no merge was possible

		Return ListWithLinkedEdgesMerged

	End Function

	Public Function ConvexHull3D() As ClsPanelEdgeCollection
		Dim points As New List(Of Point3D)()

		' Endpoints are taken from cleaned edges, so duplicated panel edges add no extra input
		' points.
		For Each edge In Clean()
			points.Add(edge.PointStart)
			points.Add(edge.PointEnd)
		Next

		Dim convexHullPoints As List(Of Point3D) = ComputeConvexHull3D(points)

		Dim convexHullEdges As New ClsPanelEdgeCollection(WindVector)

		' Points are joined in pairs, one edge per mesh edge. The mesh edges already close the hull.
		For i As Integer = 0 To convexHullPoints.Count - 2 Step 2
			convexHullEdges.Add(New ClsPanelEdge(convexHullPoints(i), convexHullPoints(i + 1), "Envelope"))
		Next

		Return convexHullEdges
	End Function


	Private Function ComputeConvexHull3D(points As List(Of Point3D)) As List(Of Point3D)
		' Use Eyeshot's ConvexHull function to compute the convex hull
		Dim convexHullMesh As devDept.Eyeshot.Entities.Mesh = devDept.Geometry.Utility.ConvexHull(points, 0, True, True)

		' Extract the points from the mesh
		Dim convexHullPoints As New List(Of Point3D)()

		' Each mesh edge adds both end vertices, so shared vertices appear several times. Pairs
		' (0,1), (2,3) and so on are the mesh edges.
		For Each edge In convexHullMesh.Edges
			convexHullPoints.Add(convexHullMesh.Vertices(edge.V1))
			convexHullPoints.Add(convexHullMesh.Vertices(edge.V2))
		Next

		Return convexHullPoints
	End Function

End Class

' Builds and checks the zone-name lists for components and cladding. GetCore first strips overhang
' entries from a list of zone names. Then, for a building structure whose current roof type is
' outside the excluded set, it appends wall, parapet and overhang zones, and finally removes
' duplicates and sorts. Is_Zone_Applicable tests one zone against such a list, with optional
' overhang and parapet filtering.
Imports ZalsaDex

<Serializable>
Public Module CCHelper
    Public Function Is_Zone_Applicable(List_Zones As IEnumerable(Of String), Zone As String, Incl_Overhangs As Boolean, Incl_Parapets As Boolean) As Boolean
        ' Any zone containing an "H" counts as an overhang, so "2_OH" and "2_OHS" are both
        ' rejected here when overhangs are excluded.
        If Incl_Overhangs = False And Zone.Contains("H") Then Return False
        If Incl_Parapets = False And Zone.Contains("_P") Then Return False

        Return List_Zones.Any(Function(item) item = Zone)

    End Function


    Public Function GetCore(newZones As IEnumerable(Of String), Optional allowedOverHangs As IEnumerable(Of String) = Nothing, Optional IncludeOverhangs As Boolean = True) As IEnumerable(Of String)

        If newZones Is Nothing Then Return New List(Of String)

        Dim L = newZones.ToList

        Dim Building = ASCE.Standard.ActiveBuilding

        ' Contains("_OH") also matches "_OHS", so every overhang variant is dropped before being
        ' rebuilt from the building's current overhang settings.
        L.RemoveAll(Function(x) x.Contains("_OH"))

        If ASCE?.Structure.GetType = GetType(ClsBuilding) Then
            If ASCE?.Standard.ActiveBuilding.CurrentRoofType.RoofTypeName.NotIn({"Floor", "Open Monoslope", "Troughed", "Pitched"}) Then
                AddWalls(L, Building.RoofType)
                AddParapet(L, Building)

                If IncludeOverhangs Then
                    AddOverHangs(L, Building, allowedOverHangs)
                End If

            End If
        End If

        L = L.Distinct.ToList
        L.Sort()
        Return L

    End Function

    Private Sub AddParapet(AL As List(Of String), Building As ClsBuilding)
        If Building.Parapet.IsParapet Then AL.AddRange({"4_P", "5_P"})
    End Sub

    Private Sub AddWalls(AL As List(Of String), RoofType As String)
        If ASCE.Standard.Structure.GetType = GetType(ClsBuilding) AndAlso RoofType <> "Domed" Then
            AL.AddRange({"4", "5"})
        End If
    End Sub
    Private Sub AddOverHangs(AL As List(Of String), Building As ClsBuilding, allowedOverHangs As IEnumerable(Of String))

        If allowedOverHangs Is Nothing Then allowedOverHangs = AL

        If Building.Overhangs IsNot Nothing Then

            ' ToList takes a snapshot of the filtered zones, so appending to AL inside the loop
            ' does not disturb the iteration. For example, {"1","2","4","5"} with both overhang
            ' and soffit gains "1_OH", "1_OHS", "2_OH" and "2_OHS".
            For Each item In AL.Where(Function(x) x.NotIn({"4", "5", "4_P", "5_P", "1W", "1L", "1C"}) AndAlso x.In(allowedOverHangs)).ToList

                If Building.Overhangs.Is_Overhang Then AL.AddRange({item & "_OH"})
                If Building.Overhangs.Is_Soffit Then AL.AddRange({item & "_OHS"})

            Next
        End If

    End Sub

End Module

''' <summary>
''' Keeps one shared instance of each of seventeen structure types, keyed by a descriptive name. The
''' shared constructor fills the table the first time the class is used, and NewStructures can be
''' called again to replace the whole table with new default instances. FileIO copies the keys into
''' a list and then calls each instance's FileIO with "Structures." added to the prefix, so every
''' structure's file keys sit one level below the caller's prefix. Because Instances has a public
''' setter, outside code can swap the entire table.
''' </summary>
<Serializable()>
Public Class Structures
    Public Shared Sub NewStructures()
        Instances = New Dictionary(Of String, IStructure) From {{"Bin", New ClsBin},
                                                                {"Building", New ClsBuilding},
                                                                {"Canopy", New ClsCanopy},
                                                                {"Chimney", New ClsChimney_Collection},
                                                                {"Garage & Rolling Doors", New ClsGarage},
                                                                {"Open Sign", New ClsOpenSign},
                                                                {"Rigid Tile", New ClsRigidTile},
                                                                {"Rooftop Equipment", New ClsRoofEquip},
                                                                {"Roof Pavers", New ClsRoofPavers},
                                                                {"Silo", New ClsSilo},
                                                                {"Single Plane Open Frame", New ClsSingleFrame},
                                                                {"Solar Panels on Roof", New ClsSolarRoof},
                                                                {"Solar Panels on Ground", New ClsSolarGround},
                                                                {"Solid Sign", New ClsSolidSign},
                                                                {"Tank", New ClsTank},
                                                                {"Trussed Tower", New ClsTower_Collection},
                                                                {"Freestanding Wall", New ClsFreestandingWall}}
    End Sub
    Shared Sub New()
        NewStructures()
    End Sub
    Public Shared Property Instances As Dictionary(Of String, IStructure)
    Public Shared Sub FileIO(prefix As String)
        For Each StrucKey In (From struc As KeyValuePair(Of String, IStructure) In Instances Select struc.Key).ToList
            Instances(StrucKey).FileIO(prefix & "Structures.")
        Next
    End Sub

End Class

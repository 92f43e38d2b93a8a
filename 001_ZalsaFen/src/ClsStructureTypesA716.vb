' Builds the A716 structure-type list by looking up thirteen shared entries by name in
' Structures.Instances, then makes Building the selected default.
Option Explicit On
Option Strict On


''' <summary>
''' Structure types for A716
''' </summary>
<Serializable>
Public Class ClsStructureTypesA716
    Inherits StructureList

    Public Sub New()
        Add(Structures.Instances("Bin"))
        Add(Structures.Instances("Building"))
        Add(Structures.Instances("Canopy"))
        Add(Structures.Instances("Chimney"))
        Add(Structures.Instances("Open Sign"))
        Add(Structures.Instances("Rooftop Equipment"))
        Add(Structures.Instances("Silo"))
        Add(Structures.Instances("Single Plane Open Frame"))
        Add(Structures.Instances("Solar Panels on Roof"))
        Add(Structures.Instances("Solid Sign"))
        Add(Structures.Instances("Tank"))
        Add(Structures.Instances("Trussed Tower"))
        Add(Structures.Instances("Freestanding Wall"))
        ' This runs after every Add, so Building is already in the list when it is selected.
        UpdateSelectedItem("Building")
    End Sub
End Class

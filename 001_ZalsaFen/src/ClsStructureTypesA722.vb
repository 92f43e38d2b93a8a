''' <summary>
''' Builds a serializable structure list filled with fifteen entries looked up by name in
''' Structures.Instances, in the order written, then selects Building as the default.
''' </summary>
<Serializable>
Public Class ClsStructureTypesA722 : Inherits StructureList
    ''' <summary>
    ''' Filling happens in the constructor, so every new instance starts with the same entries and
    ''' the same default selection.
    ''' </summary>
    Public Sub New()
        ' The base constructor runs first so the base list exists before any Add call.
        MyBase.New
        ' Each name must match a key in Structures.Instances.
        MyBase.Add(Structures.Instances("Bin"))
        MyBase.Add(Structures.Instances("Building"))
        MyBase.Add(Structures.Instances("Canopy"))
        MyBase.Add(Structures.Instances("Chimney"))
        MyBase.Add(Structures.Instances("Open Sign"))
        MyBase.Add(Structures.Instances("Rooftop Equipment"))
        MyBase.Add(Structures.Instances("Roof Pavers"))
        MyBase.Add(Structures.Instances("Silo"))
        MyBase.Add(Structures.Instances("Single Plane Open Frame"))
        MyBase.Add(Structures.Instances("Solar Panels on Ground"))
        MyBase.Add(Structures.Instances("Solar Panels on Roof"))
        MyBase.Add(Structures.Instances("Solid Sign"))
        MyBase.Add(Structures.Instances("Tank"))
        MyBase.Add(Structures.Instances("Trussed Tower"))
        MyBase.Add(Structures.Instances("Freestanding Wall"))
        ' The default selection must be one of the names added above.
        UpdateSelectedItem("Building")
    End Sub
End Class

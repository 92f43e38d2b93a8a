''' <summary>
''' Holds three panel collections (windward, leeward and side); being serializable, it requires each
''' collection type to be serializable too.
''' </summary>
<Serializable()> Public Class ClsWallPanels

    Public Property Windward As ClsPanel_Collection
    Public Property Leeward As ClsPanel_Collection
    Public Property Side As ClsPanel_Collection

End Class

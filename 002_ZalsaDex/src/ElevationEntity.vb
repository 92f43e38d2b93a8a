''' <summary>
''' Records an elevation on a layer with the components found there. Both constructors create
''' Components, and the three-argument one seeds it with a single component.
''' </summary>
<Serializable()> Public Class ElevationEntity
    Sub New()
        Components = New List(Of String)
    End Sub
    Sub New(Elevation As Double, Component As String, Layer As String)
        Components = New List(Of String)
        Me.Elevation = Elevation
        Me.Components.Add(Component)
        Me.Layer = Layer
    End Sub
    Public Elevation As Double
    Public Layer As String
    Public Components As List(Of String)
    Public DistanceBelow As Double
    Public ElevationAdjustment As Double
End Class

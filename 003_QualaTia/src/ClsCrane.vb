' Holds one crane point for a lift: whether a spreader beam is used, the crane height above the
' lift points, a location mode, X/Z coordinates and the crane's reaction results. The
' parameterized constructor is the one ClsCrane_Collection.Add calls, passing the collection as
' parent, and it numbers the crane from the count of the collection that Parents.GetParent
' resolves. Description shows an override text when one is given, otherwise a numbered default.
Imports ZalsaDex
Imports ZalsaDex.Units
Imports ZalsaDex.PublicConst

<Serializable>
Public Class ClsCrane
    Inherits UniversalParent

    Public Property IsSpreaderBeam As Boolean
    Public Property VerticalDist As New Length(Me, Html.Subscript("H", "crane"), "Height of crane above Lift points") With {.SetDefaultFeetMeters = True}
    Public Property CraneLocation As CraneLocations = CraneLocations.Above_Lift_Points
    Public Property Reactions_Col As New ClsReactions_Collection

    Private ReadOnly Property CraneCol As ClsCrane_Collection
        Get
            Return Parents.GetParent(Of ClsCrane_Collection)(Me)
        End Get
    End Property
    ''' <summary>
    ''' Parameterless defaults: crane 1 with a spreader at 10 ft, placed at the multipoint center,
    ''' which replaces the Above_Lift_Points initializer on CraneLocation.
    ''' </summary>
    Public Sub New()
        Me.CraneNo = 1
        Me.IsSpreaderBeam = True
        Me.VerticalDist.Feet.Value = 10
        Me.CraneLocation = CraneLocations.At_MultiPoint_Center
        Me.X.Feet.Value = 0
        Me.Z.Feet.Value = 0
    End Sub
    Public Sub New(_Parent As Object, _IsSpreader As Boolean, _VerticalDist As Length, _CraneLocation As CraneLocations, CranePtx As Double, CranePtz As Double, Optional _DescriptionOverride As String = Nothing)
        MyBase.New()
        Me.Parent = _Parent

        _Description = _DescriptionOverride
        Me.IsSpreaderBeam = _IsSpreader
        ' Only the feet value is copied, so this crane keeps its own Length object.
        Me.VerticalDist.Feet.Value = _VerticalDist.Feet
        Me.CraneLocation = _CraneLocation
        Me.X.Feet.Value = CranePtx
        Me.Z.Feet.Value = CranePtz

        ' Parent must be set first. Add calls this before appending, so a collection holding 2
        ' cranes gives CraneNo 3.
        Me.CraneNo = Me.CraneCol.Count + 1

    End Sub

    Public Property CraneNo As Integer = 0


    ReadOnly Property Description As String
        Get
            ' A Nothing override with CraneNo 2 gives "Crane 2".
            Return If(_Description, $"Crane {Me.CraneNo}")
        End Get
    End Property

    Private _Description As String = Nothing

    Public Property X As New Length(Me, "X", "Crane Point X Coordinate") With {.SetDefaultFeetMeters = True}
    Public Property Z As New Length(Me, "Z", "Crane Point Z Coordinate") With {.SetDefaultFeetMeters = True}

End Class

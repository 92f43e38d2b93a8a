' Provides named, shared wind-direction instances grouped by the sets they belong to. The list
' itself starts empty, because none of these shared fields is added to it here. Several
' descriptions share a vector, e.g. Normal to Ridge, Wind Dir +Y, Transverse and Load Case A all
' use (0, 1, 0), so the description rather than the vector tells them apart.
Imports devDept.Geometry

''' <summary>
''' A list of used Wind Directions
''' </summary>
<Serializable()> Public Class ClsWindDirectionCol

    Inherits List(Of ClsWindDirection)

#Region "Wind Directions"

    ''' <summary>
    ''' Parallel to Ridge is +X, so the ridge runs along X and Normal to Ridge is +Y. The eave pair
    ''' is the exact reverse of the ridge pair.
    ''' </summary>
    Public Shared NormToRidge As New ClsWindDirection("Normal to Ridge", New Vector3D(0, 1, 0))
    Public Shared ParToRidge As New ClsWindDirection("Parallel to Ridge", New Vector3D(1, 0, 0))
    Public Shared NormToEave As New ClsWindDirection("Normal to Eave", New Vector3D(0, -1, 0))
    Public Shared ParToEave As New ClsWindDirection("Parallel to Eave", New Vector3D(-1, 0, 0))
    Public Shared PosX As New ClsWindDirection("Wind Dir +X", New Vector3D(1, 0, 0))
    Public Shared NegX As New ClsWindDirection("Wind Dir -X", New Vector3D(-1, 0, 0))
    Public Shared PosY As New ClsWindDirection("Wind Dir +Y", New Vector3D(0, 1, 0))
    Public Shared NegY As New ClsWindDirection("Wind Dir -Y", New Vector3D(0, -1, 0))

    'OS
    Public Shared Deg0 As New ClsWindDirection("Wind Dir 0 Deg", New Vector3D(1, 0, 0))
    Public Shared Deg90 As New ClsWindDirection("Wind Dir 90 Deg", New Vector3D(0, 1, 0))
    Public Shared Deg180 As New ClsWindDirection("Wind Dir 180 Deg", New Vector3D(-1, 0, 0))
    Public Shared Transverse As New ClsWindDirection("Transverse", New Vector3D(0, 1, 0))
    Public Shared Longitudinal As New ClsWindDirection("Longitudinal", New Vector3D(1, 0, 0))
    Public Shared TransverseTorsional As New ClsWindDirection("Transverse Torsional", New Vector3D(0, 1, 0))
    Public Shared LongitudinalTorsional As New ClsWindDirection("Longitudinal Torsional", New Vector3D(1, 0, 0))

    'IS
    Public Shared LoadCaseA As New ClsWindDirection("Load Case A", New Vector3D(0, 1, 0))
    Public Shared LoadCaseB As New ClsWindDirection("Load Case B", New Vector3D(1, 0, 0))

#End Region

End Class

' Sweeps a profile along a path into an Eyeshot solid, then multiplies it with mirrored and
' translated copies; ClsSweep_Collection stores sweeps found by a case-insensitive key. SweepsList
' applies all mirror planes first and all translations afterwards, so the translated copies
' include the mirrored ones.
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry

Public Class ClsSweep
    Public Key As String, Path As List(Of ICurve), Profile As List(Of ICurve)
    Public TranslatedClones As List(Of Vector3D), MirroredClones As List(Of Plane)
    Public Sub New(_Key As String, _Path As List(Of ICurve), _Profile As List(Of ICurve), Optional _TranslatedClones As List(Of Vector3D) = Nothing, Optional _MirroredClones As List(Of Plane) = Nothing)
        Key = _Key
        Path = _Path
        Profile = _Profile
        TranslatedClones = _TranslatedClones
        MirroredClones = _MirroredClones
    End Sub
    Private Function Sweep() As Solid
        ' Path and profile curves are each joined into one CompositeCurve, the profile becomes a
        ' Region, and the sweep uses tolerance 0.01 with rotation-minimizing frames.
        Return Solid.Sweep(New CompositeCurve(Path), New Region(New CompositeCurve(Profile)), 0.01, sweepMethodType.RotationMinimizingFrame, True)
    End Function

    Public Function SweepsList() As List(Of Solid)
        Dim X As New List(Of Solid)
        Dim _sweep = Me.Sweep
        X.Add(_sweep)

        ' Each plane or vector works on a clone of the list as it stands, so the count doubles per
        ' step: two planes give 1→2→4 solids, and one translation vector then gives 8.
        If MirroredClones.HasItems Then
            For Each _mirror In MirroredClones
                For Each _solid In X.Clone
                    X.Add(MirrorEntity(_mirror, _solid))
                Next
            Next
        End If

        If TranslatedClones.HasItems Then
            For Each _vector In TranslatedClones
                Dim items = X.Clone
                For Each _solid In items
                    ' The solid is cloned before translating, so the source stays in place and
                    ' remains in the list.
                    Dim translated = CType(_solid.Clone, Solid)
                    translated.Translate(_vector)
                    X.Add(translated)
                Next
            Next
        End If
        Return X
    End Function

End Class
<Serializable>
Public Class ClsSweep_Collection
    Inherits List(Of ClsSweep)

    Public Sub New()

    End Sub

    ''' <summary>
    ''' The comparison ignores case; the first match is returned, or Nothing if no key matches.
    ''' </summary>
    Public Overloads Function FindKey(Key As String) As ClsSweep
        For Each item As ClsSweep In Me
            If item.Key.ToLower = Key.ToLower Then Return item
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Only the first match is removed; leaving the loop right after Remove keeps the enumeration
    ''' from running on the changed list.
    ''' </summary>
    Public Overloads Sub DeleteKey(Key As String)
        For Each item As ClsSweep In Me
            If item.Key.ToLower = Key.ToLower Then Remove(item) : Exit For
        Next
    End Sub
End Class

Imports devDept.Geometry

Public Module Sort
    Public Structure Pt_Col
        Public Ang As Double
        Public Pt As Point3D
    End Structure

    ''' <summary>
    ''' Each Sort_by_ function returns a new list and leaves the input list as it is. The suffix
    ''' gives the key order. OrderBy is a stable sort, so points equal on every key keep their input
    ''' order. Comparison is exact on Double, so nearly equal coordinates are not grouped together.
    ''' Example: (1,2,0), (1,1,5), (0,9,9) sorted XYZ gives (0,9,9), (1,1,5), (1,2,0).
    ''' </summary>
    Public Function Sort_by_XYZ(List_Points3D As List(Of Point3D)) As List(Of Point3D)
        Return List_Points3D.OrderBy(Function(k) k.X).ThenBy(Function(k) k.Y).ThenBy(Function(k) k.Z).ToList
    End Function

    Public Function Sort_by_XZY(List_Points3D As List(Of Point3D)) As List(Of Point3D)
        Return List_Points3D.OrderBy(Function(k) k.X).ThenBy(Function(k) k.Z).ThenBy(Function(k) k.Y).ToList
    End Function

    Public Function Sort_by_ZXY(List_Points3D As List(Of Point3D)) As List(Of Point3D)
        Return List_Points3D.OrderBy(Function(k) k.Z).ThenBy(Function(k) k.X).ThenBy(Function(k) k.Y).ToList
    End Function

    Public Function Sort_by_YXZ(List_Points3D As List(Of Point3D)) As List(Of Point3D)
        Return List_Points3D.OrderBy(Function(k) k.Y).ThenBy(Function(k) k.X).ThenBy(Function(k) k.Z).ToList
    End Function

    ''' <summary>
    ''' Y is descending here, so the highest Y comes first, and ties are broken by ascending X and
    ''' then ascending Z.
    ''' </summary>
    Public Function Sort_by_YXZ_DescAscAsc(List_Points3D As List(Of Point3D)) As List(Of Point3D)
        Return List_Points3D.OrderByDescending(Function(k) k.Y).ThenBy(Function(k) k.X).ThenBy(Function(k) k.Z).ToList
    End Function

    ''' <summary>
    ''' Both X and Y run high to low, and only Z breaks remaining ties in ascending order.
    ''' </summary>
    Public Function Sort_by_XYZ_DescDescAsc(List_Points3D As List(Of Point3D)) As List(Of Point3D)
        Return List_Points3D.OrderByDescending(Function(k) k.X).ThenByDescending(Function(k) k.Y).ThenBy(Function(k) k.Z).ToList
    End Function

    ''' <summary>
    ''' Returns the mean of each coordinate, not the midpoint of the extremes: (0,0,0), (2,0,0),
    ''' (10,0,0) gives (4,0,0). The source is enumerated three times, and Average throws
    ''' InvalidOperationException on an empty sequence.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function MidPoint(List_Points3d As IEnumerable(Of Point3D)) As Point3D
        Dim x = List_Points3d.Average(Function(pt) pt.X)
        Dim y = List_Points3d.Average(Function(pt) pt.Y)
        Dim z = List_Points3d.Average(Function(pt) pt.Z)
        Return New Point3D(x, y, z)
    End Function

End Module

Public Module CCExtensions
    ''' <summary>
    ''' Check if the string code contains "H", internally used for overhangs
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function IsOverhang(ByVal Zone As String) As Boolean
        Return If(Zone Is Nothing, False, Zone.ToUpper().Contains("H"))
    End Function

    ''' <summary>
    ''' Parapet zones
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function IsParapet(ByVal Zone As String) As Boolean
        Return If(Zone Is Nothing, False, Zone.Contains("P"))
    End Function

    ''' <summary>
    ''' To display zones on a windward wall by order 1'|1|2, where "1'" has lower position that "1"
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function Reorder1PrimeBefore1(ByVal ZoneList As Generic.List(Of String)) As Generic.List(Of String)

        Dim IndexOf1 As Integer = ZoneList.IndexOf("1")
        Dim IndexOf1Prime As Integer = ZoneList.IndexOf("1'")

        ' Swaps only when both are present and "1" comes first; a missing "1'" gives -1, so
        ' nothing changes.
        If IndexOf1 >= 0 AndAlso IndexOf1 < IndexOf1Prime Then
            ZoneList.Item(IndexOf1) = "1'"
            ZoneList.Item(IndexOf1Prime) = "1"
        End If

        ' The caller's list is changed in place and the same instance is returned.
        Return ZoneList
    End Function
    ''' <summary>
    ''' Returns the object itself, to hand on the target of a With block.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function Self(Of T)(ByVal value As T) As T
        Return value
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function [As](Of T)(ByVal value As Object) As T
        Return CType(value, T)
    End Function

    ''' <summary>
    ''' Adds a point offset from the last one along X only.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function AddRelative(ByVal value As Generic.List(Of devDept.Geometry.Point2D), ByVal X As Double) As Generic.List(Of devDept.Geometry.Point2D)
        Return value.AddRelative(X, 0)
    End Function
End Module

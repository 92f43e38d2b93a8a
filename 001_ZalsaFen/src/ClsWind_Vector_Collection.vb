<Serializable()> Public Class ClsWind_Vector_Collection
    Inherits List(Of ClsWind_Vector)

    ''' <summary>
    ''' Writes the direction and pressure type onto the vector itself before storing it. The
    ''' inherited single-argument Add still exists and leaves both fields as they were.
    ''' </summary>
    Public Overloads Sub Add(WindVec As ClsWind_Vector, Wind_Direction As String, PressType As String)
        WindVec.Wind_Direction = Wind_Direction
        WindVec.PressType = PressType
        MyBase.Add(WindVec)
    End Sub


    ''' <summary>
    '''  Sorts the collection by Press(Desc)Area
    '''  Always in this order !!!
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SortByDescPressArea() As ClsWind_Vector_Collection

        'Use a List to sort
        Dim SortingList As New List(Of ClsWind_Vector)

        For Each item As ClsWind_Vector In Me
            SortingList.Add(item)
        Next

        'Sort the vectors using multiple criteria
        Dim Sorted As List(Of ClsWind_Vector) = SortingList.OrderBy(Function(k) k.Desc).ThenByDescending(Function(k) k.Press).ThenByDescending(Function(k) k.Area).ToList

        'Create a New Collection to send back
        Dim SortedCollection As New ClsWind_Vector_Collection

        ' This resolves to the inherited Add, so Wind_Direction and PressType are kept.
        For Each item As ClsWind_Vector In Sorted
            SortedCollection.Add(item)
        Next

        Return SortedCollection
    End Function

    ''' <summary>
    ''' Returns only the wind vectors for a given direction
    ''' </summary>
    ''' <param name="Wind_Direction"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Wind_Vectors_Dir(Wind_Direction As String, PressType As String, WallsOnly As Boolean) As ClsWind_Vector_Collection
        ' Returns an empty collection when nothing matches. Both Wind_Direction and PressType must
        ' equal the vector's strings exactly.
        Dim Col As New ClsWind_Vector_Collection
        For Each item As ClsWind_Vector In Me
            'Check Wind Dir
            If item.Wind_Direction = Wind_Direction And item.PressType = PressType Then
                If WallsOnly Then
                    If Not item.Contains_Roof Then Col.Add(item)
                Else
                    Col.Add(item)
                End If
            End If
        Next
        Return Col
    End Function

    Private Sub Console_Writeline()
        For Each Wind_Vec In Me
            Dim Msg As String = ""
            Msg &= Wind_Vec.Desc & "  "
            Msg &= Format(Wind_Vec.Press, "#.##") & "  "
            Msg &= Format(Wind_Vec.Area, "#.##") & "  "
            Msg &= Wind_Vec.Wind_Direction & "  "
            Msg &= Wind_Vec.PressType & "  "
            Msg &= Wind_Vec.AreaType & "  "
        Next
    End Sub

End Class

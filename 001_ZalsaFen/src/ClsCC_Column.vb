' Holds a column's two descriptions, its unit and two lists of doubles, and formats either list as
' strings through that unit.
Imports ZalsaDex

<Serializable()>
Public Class ClsCC_Column

    Public Property Col_Desc As String
    Public Property Col_Desc1 As String
    Public Property Col_Units As ClsUnit
    Public Property Press_Pos As New List(Of Double)
    Public Property Press_Neg As New List(Of Double)

    ''' <summary>
    ''' The query runs lazily, so Col_Units must be set when the result is enumerated; a non-empty
    ''' list with no unit throws NullReferenceException.
    ''' </summary>
    Function PressListPos() As IEnumerable(Of String)
        Return From x In Press_Pos
               Select Col_Units.SendStrToForm(x, False, False)
    End Function

    Function PressListNeg() As IEnumerable(Of String)
        Return From x In Press_Neg
               Select Col_Units.SendStrToForm(x, False, False)
    End Function

End Class

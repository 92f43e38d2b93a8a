''' <summary>
''' Contract for an object that yields a sequence of Double elevations on request.
''' </summary>
Public Interface IElevations
    Function List_Elev() As IEnumerable(Of Double)
End Interface

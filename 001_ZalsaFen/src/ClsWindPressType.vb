''' <summary>
''' Class for Wind Pressure Type
''' </summary>
<Serializable()> Public Class ClsWindPressType

#Region "Properties"

    Property PressType As String
    Property Pressure As Double

#End Region

#Region "Methods"

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Stores the name and pressure as given; the collection's GetPressure finds entries by this
    ''' exact PressType text.
    ''' </summary>
    Public Sub New(_PressType As String, _Pressure As Double)
        PressType = _PressType
        Pressure = _Pressure
    End Sub

#End Region

End Class

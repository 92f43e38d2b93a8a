''' <summary>
''' Class for Wind Pressure Type Collection
''' </summary>
<Serializable()> Public Class ClsWindPressTypeCollection
    Inherits List(Of ClsWindPressType)

#Region "Overloads Constructor"

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Adds the three entries in a fixed order. Lookups must use these exact names.
    ''' </summary>
    Public Sub New(PressPosGCPi As Double, PressNegGCPi As Double, PressMin As Double)

        Add("+GCPi", PressPosGCPi)
        Add("-GCPi", PressNegGCPi)
        Add("Min Pressure", PressMin)

    End Sub

    ''' <summary>
    ''' Lets a name and value be added without building the item first.
    ''' </summary>
    Public Overloads Sub Add(_PressType As String, _Pressure As Double)
        MyBase.Add(New ClsWindPressType(_PressType, _Pressure))
    End Sub

#End Region

#Region "Get Pressure Type by Name"

    ''' <summary>
    ''' Returns Press. Type pressure
    ''' </summary>
    ''' <param name="PressType"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetPressure(PressType As String) As Double
        ' Returns the first matching entry's pressure. With no match, FirstOrDefault yields 0, so
        ' a misspelt name reads as zero pressure rather than raising an error.
        Return Me.Where(Function(item) item.PressType = PressType).Select(Function(item) item.Pressure).FirstOrDefault
    End Function

#End Region

End Class

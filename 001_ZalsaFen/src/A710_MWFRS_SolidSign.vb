''' <summary>
''' Solid-sign variant whose double-faced processing leaves Cf_AB and the output untouched and whose
''' Case B eccentricity is a fixed 0.2.
''' </summary>
<Serializable>
Public Class A710_MWFRS_SolidSign
    Inherits ClsMWFRSSolidSignBase
#Region "Overrides"


    Protected Overrides Sub ProcessDoubleFaced(SolidSign As ClsSolidSign, ByRef Cf_AB As Double, Output As ZalsaDex.ClsOutput_Collection)
    End Sub

    Protected Overrides Function CaseB_eccentricity(SolidSign As ZalsaFen.ClsSolidSign, Optional Output As ZalsaDex.ClsOutput_Collection = Nothing) As Double

        Return 0.2

    End Function


#End Region

End Class

''' <summary>
''' Holds the wind-exposed areas of riser parts plus two force coefficients; Total adds the five
''' areas only, and ShieldWindArea sets every value to zero.
''' </summary>
<Serializable>
Public Class ClsWindArea
    Property Riser As Double
    Property Piping As Double
    Property Ladder As Double
    Property Platform As Double
    Property Attach As Double

    Private _Cf_Riser As Double
    Property Cf_Riser As Double
        Get
            Return _Cf_Riser
        End Get
        Set(value As Double)
            _Cf_Riser = value
        End Set
    End Property
    Property Cf_LandP As Double

    ''' <summary>
    ''' The coefficients are not part of the sum, so after ShieldWindArea the result is 0.
    ''' </summary>
    Function Total() As Double
        Return Riser + Ladder + Platform + Piping + Attach
    End Function

    Sub ShieldWindArea()
        Riser = 0
        Piping = 0
        Ladder = 0
        Platform = 0
        Attach = 0
        Cf_Riser = 0
        Cf_LandP = 0
    End Sub

End Class

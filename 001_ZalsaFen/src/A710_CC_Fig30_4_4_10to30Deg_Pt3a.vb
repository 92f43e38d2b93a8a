' Extends the 10 to 30 degree Fig30_4_4 figure, then calls Pt3a_NewConstructor.
<Serializable()> Partial Public Class A710_CC_Fig30_4_4_10to30Deg_Pt3a
    Inherits A710_CC_Fig30_4_4_10to30Deg

    Public Sub New()

        Pt3a_NewConstructor()

    End Sub

End Class

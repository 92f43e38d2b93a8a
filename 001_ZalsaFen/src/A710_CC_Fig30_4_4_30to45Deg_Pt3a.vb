' Extends the 30 to 45 degree Fig30_4_4 figure, then calls Pt3a_NewConstructor.
<Serializable()> Partial Public Class A710_CC_Fig30_4_4_30to45Deg_Pt3a
    Inherits A710_CC_Fig30_4_4_30to45Deg

    Public Sub New()

        Pt3a_NewConstructor()

    End Sub

End Class

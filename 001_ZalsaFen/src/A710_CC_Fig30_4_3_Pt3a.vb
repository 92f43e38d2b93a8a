' Extends the A710_CC_Fig30_4_3 figure, running Pt3a_NewConstructor after base construction.
<Serializable()> Partial Public Class A710_CC_Fig30_4_3_Pt3a
    Inherits A710_CC_Fig30_4_3

    Public Sub New()

        Pt3a_NewConstructor()

    End Sub

End Class

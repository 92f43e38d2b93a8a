' Extends the A710_CC_Fig30_4_6 figure, running Pt3a_NewConstructor after base construction.
<Serializable()> Partial Public Class A710_CC_Fig30_4_6_Pt3a
    Inherits A710_CC_Fig30_4_6

    Public Sub New()

        Pt3a_NewConstructor()

    End Sub

End Class

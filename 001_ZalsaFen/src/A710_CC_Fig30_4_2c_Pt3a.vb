' Extends the A710_CC_Fig30_4_2c figure, running Pt3a_NewConstructor after base construction.
<Serializable()> Partial Public Class A710_CC_Fig30_4_2c_Pt3a
    Inherits A710_CC_Fig30_4_2c

    Public Sub New()

        Pt3a_NewConstructor()

    End Sub

End Class

' Extends the A710_CC_Fig30_4_1 figure, calling Pt3a_NewConstructor after the base constructor
' runs.
<Serializable()> Partial Public Class A710_CC_Fig30_4_1_Pt3a
    Inherits A710_CC_Fig30_4_1

    Public Sub New()

        Pt3a_NewConstructor()

    End Sub

End Class

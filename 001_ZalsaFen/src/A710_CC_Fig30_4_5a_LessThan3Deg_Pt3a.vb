' Extends the under 3 degree Fig30_4_5a figure, then calls Pt3a_NewConstructor.
<Serializable()> Partial Public Class A710_CC_Fig30_4_5a_LessThan3Deg_Pt3a
    Inherits A710_CC_Fig30_4_5a_LessThan3Deg


    Public Sub New()

        Pt3a_NewConstructor()

    End Sub

End Class

' Extends the overhang variant of Fig30_4_2a, then calls Pt3a_NewConstructor afterwards.
<Serializable()> Partial Public Class A710_CC_Fig30_4_2a_Pt3a_OH
    Inherits A710_CC_Fig30_4_2a_OH

    Public Sub New()

        Pt3a_NewConstructor()

    End Sub

End Class

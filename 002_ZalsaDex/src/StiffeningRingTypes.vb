' Ring options none, partial, ring or ring ID; [_Partial] has an underscore and brackets because
' Partial is a keyword.
Partial Module PublicConst
    Structure StiffeningRingTypes
        Public Const None As String = "None"
        Public Const [_Partial] As String = "Partial"
        Public Const Ring As String = "Ring"
        Public Const RingID As String = "Ring ID"
    End Structure
End Module

' Five guy wire adjustment fittings, each stored as its display text, such as "Jaw-Eye" or "Take
' Up".
Partial Module PublicConst

    Structure GuyWireAdjustmentTypes
        Public Const JawJaw As String = "Jaw-Jaw"
        Public Const JawEye As String = "Jaw-Eye"
        Public Const OpenStrand As String = "Open Strand"
        Public Const TakeUp As String = "Take Up"
        Public Const Turnbuckle As String = "Turnbuckle"

    End Structure

End Module

' Diameter entry choices OD, ID or Manual; the OD text is the same as DiaTypes.OD.
Partial Module PublicConst
    Structure DiameterTypes

        Public Const OD As String = "OD"
        Public Const ID As String = "ID"
        Public Const Manual As String = "Manual"
    End Structure

End Module

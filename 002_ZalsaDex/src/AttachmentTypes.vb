' String names for three attachment kinds: cylinder, beam and plate.
Partial Module PublicConst
    Structure AttachmentTypes

        Public Const Cylinder As String = "Cylinder"
        Public Const Beam As String = "Beam"
        Public Const Plate As String = "Plate"
    End Structure

End Module

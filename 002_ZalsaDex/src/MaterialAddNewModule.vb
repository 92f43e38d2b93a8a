''' <summary>
''' Lists, as string constants, the bases on which a new material can be added.
''' </summary>
Public Module MaterialAddNewModule
    Public Structure AddMaterialBasis
        Public Const Manual As String = "Manual"
        Public Const Copy As String = "Copy Existing Material"
        Public Const Valretro As String = "Valretro Custom Addition"
    End Structure

End Module

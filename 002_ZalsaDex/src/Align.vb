' Integer alignment codes for left, center and right, numbered 0, 1 and 2.
Imports ZalsaDex.General

Partial Module PublicConst
    Structure Align
        Public Const Left As Integer = 0
        Public Const Center As Integer = 1
        Public Const Right As Integer = 2
    End Structure
End Module

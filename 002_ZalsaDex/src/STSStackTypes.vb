' Lined or unlined stack labels; Lined is all caps "LINED", but UnLined keeps mixed case.
Imports System

Partial Module PublicConst
    Structure STSStackTypes

        Public Const Lined As String = "LINED"
        Public Const UnLined As String = "UnLined"

    End Structure


End Module

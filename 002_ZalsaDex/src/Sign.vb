Partial Module PublicConst
    ''' <summary>
    ''' Enum values run 0 to 2 in declaration order.
    ''' </summary>
    Enum Sign
        Signed
        UnSigned
        ScientificU
    End Enum
End Module

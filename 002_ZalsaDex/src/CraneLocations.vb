Partial Module PublicConst
    ''' <summary>
    ''' Enum values run 0, 1, 2 in declaration order, so inserting a member renumbers the ones after
    ''' it.
    ''' </summary>
    Enum CraneLocations
        COG
        Custom
        Mid
    End Enum
End Module

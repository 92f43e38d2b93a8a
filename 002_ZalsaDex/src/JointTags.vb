' Joint tag enum; CenterOfGravity is an alias of COG, so both have the value zero.
Partial Module PublicConst

    Enum JointTags
        COG
        LiftPoint
        LoadPoint
        CranePoint
        CraneRestraint
        CenterOfGravity = COG
    End Enum
End Module

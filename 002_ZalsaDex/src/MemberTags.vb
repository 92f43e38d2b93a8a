' Member tag enum valued from zero in order; Structure is bracketed because it is a keyword.
Partial Module PublicConst

    Enum MemberTags
        [Structure]
        LiftCable
        StructureToLug
        SpreaderBeam
        MemberStack
        MemberRigid
        MemberCableFromPtToCrane
        MemberVerticalStack
    End Enum
End Module

' Crane position choices. Values count up from zero in the listed order, so inserting a member
' shifts every member after it.
Partial Module PublicConst
    Enum CraneLocations
        COG
        Custom
        Mid
        Central
        MidPoints
        CL
        LC
        CrnBtwLugs
        CrnOverCOG
        Above_Lift_Points
        At_MultiPoint_Center
    End Enum
End Module

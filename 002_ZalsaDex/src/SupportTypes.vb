' Support kinds: fixed and pinned, guides with displacement, gap or spring, fixed with springs,
' deadman options and custom. Four values begin with "Guide", so a prefix test for Guide matches
' all of them. These texts differ from PublicConst's "Fixity_Fixed" and "Fixity_Pinned".
Imports System

Partial Module PublicConst
    Structure SupportTypes
        'Global
        Public Const Fixed As String = "Fixed"
        Public Const Pinned As String = "Pinned"
        Public Const Guide As String = "Guide"
        Public Const GuideWDisplacement As String = "Guide w/ Displacement"
        Public Const GuideWGap As String = "Guide w/ Gap"
        Public Const GuideWSpring As String = "Guide w/ Spring"
        Public Const FixedWSprings As String = "Fixed w/ Spring(s)"

        Public Const DeadmanSprings As String = "Deadman Spring(s)"
        Public Const Deadman As String = "Deadman"
        Public Const Custom As String = "Custom"

    End Structure
End Module

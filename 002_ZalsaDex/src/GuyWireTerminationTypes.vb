' Guy wire termination labels, including Custom and a Not Applicable entry.
Partial Module PublicConst

    Structure GuyWireTerminationTypes
        Public Const Spelter As String = "Spelter"
        Public Const RopeClips As String = "Rope Clips"
        Public Const NotApplicable As String = "Not Applicable"
        Public Const Custom As String = "Custom"
    End Structure

End Module

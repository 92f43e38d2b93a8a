' Lug wizard identifiers grouped by host member: channel, cylinder, I-beam and plate. Each text is
' "Lug_", then the host, then the lug arrangement, so the End entries of Channel and IBeam share a
' name but have different texts.
Partial Module PublicConst
    Structure LugWizards
        Structure Channel
            Public Const Web As String = "Lug_Channel_Web"
            ''' <summary>
            ''' End needs brackets because it is a keyword, as does the IBeam End below.
            ''' </summary>
            Public Const [End] As String = "Lug_Channel_End"
        End Structure

        Structure Cylinder
            Public Const Vertical As String = "Lug_Cylinder_Vertical"
            Public Const Longitudinal As String = "Lug_Cylinder_Longitudinal"
            Public Const Transverse As String = "Lug_Cylinder_Transverse"
            Public Const Stub As String = "Lug_Cylinder_Stub"
            Public Const Trunnion As String = "Lug_Cylinder_Trunnion"
        End Structure

        Structure IBeam
            Public Const Parallel As String = "Lug_IBeam_Parallel"
            Public Const Lapped As String = "Lug_IBeam_Lapped"
            Public Const Transverse As String = "Lug_IBeam_Transverse"
            Public Const [End] As String = "Lug_IBeam_End"
        End Structure

        Structure Plate
            Public Const Parallel As String = "Lug_Plate_Parallel"
            Public Const Perpendicular As String = "Lug_Plate_Perpendicular"
        End Structure

    End Structure

End Module

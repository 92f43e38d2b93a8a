' Vortex device options: none, tuned liquid or mass damper, helical strakes, or a damping pad.
Partial Module PublicConst

    Structure VortexDevice
        Public Const None = "None"
        Public Const TLD = "Tuned Liquid Damper"
        Public Const TMD = "Tuned Mass Damper"
        Public Const Strakes = "Helical Strakes"
        Public Const DampPad As String = "Damping Pad"
    End Structure

End Module

' Upper-case structural shape names, from NONE through channel, angle, I-beam, tee, rectangular
' tube and flat to CUSTOM; TubeRect is stored as "TUBE RECT", with a space.
Partial Module PublicConst
    Structure Shapes

        Public Const None As String = "NONE"
        Public Const Channel As String = "CHANNEL"
        Public Const Angle As String = "ANGLE"
        Public Const IBeam As String = "IBEAM"
        Public Const Tee As String = "TEE"
        Public Const TubeRect As String = "TUBE RECT"
        Public Const Flat As String = "FLAT"
        Public Const Custom As String = "CUSTOM"
    End Structure

End Module

''' <summary>
''' Holds bolt option labels as string constants in four structures: thread pitch, design basis,
''' tension basis and the bolt area used. Each value is display text rather than a number.
''' </summary>
Public Structure BoltPitchTypes
    Public Const Coarse As String = "COARSE"
    Public Const Fine As String = "FINE"
    Public Const Thread8 As String = "8-Thread"

End Structure

Public Structure BoltDesignBasisTypes
    Public Const AISC15 As String = "AISC 15th edition"
    Public Const BandY As String = "Brownell & Young"
    Public Const CSA_S16 As String = "CSA S16"
    Public Const CSA_A23_19 As String = "CSA A23.3:2019"
    Public Const BS As String = "British"
    Public Const ACI318_19 As String = "ACI 318-19"
End Structure

''' <summary>
''' BandY holds the same text here as in BoltDesignBasisTypes, so one stored string matches either
''' structure.
''' </summary>
Public Structure BoltTensionBasisTypes
    Public Const BandY As String = "Brownell & Young"
    Public Const STS As String = "ASME STS-1"
End Structure

Public Structure BoltAreaTypes
    Public Const Nominal As String = "Nominal Area"
    Public Const Minor As String = "Minor Area"
    Public Const Tensile As String = "Tensile Area"
    Public Const Shear As String = "Shear Area"
End Structure

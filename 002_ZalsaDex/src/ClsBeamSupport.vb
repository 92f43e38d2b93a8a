''' <summary>
''' Keeps one beam-and-support record: grid label, length, width, spacing, fixity text and two
''' Stiffener objects. The constructor zeroes the dimensions, sets fixity to "Fixity_Fixed" and
''' creates both stiffeners. SetAll replaces every value at once. FileIO hands each value and its
''' default to LineIO under a prefixed key, then calls each stiffener's own FileIO.
''' </summary>
<Serializable()>
Public Class ClsBeamSupport

    'Beam & Support Data
    Private Property BeamGrid As String
    Private Property Length As Double      'Length of flat plate or media dimension for rings
    Private Property Spacing As Double     '[meter] Base spacing
    Private Property Width As Double       '[meter] Beam width
    Private Property Fixity As String

    Private Property Beam_B1 As Stiffener
    Private Property Beam_B2 As Stiffener

    Sub New()
        Length = 0.0
        Width = 0.0
        Spacing = 0.0
        Fixity = "Fixity_Fixed"

        Beam_B1 = New Stiffener
        Beam_B2 = New Stiffener
    End Sub


    Sub SetAll(_BeamGrid As String, _Length As Double, _Width As Double,
               _Spacing As Double, _Fixity As String,
               _Beams_Stiff As Stiffener, _Beams_Vstiff As Stiffener)
        BeamGrid = _BeamGrid
        Length = _Length
        Width = _Width
        Spacing = _Spacing
        Fixity = _Fixity

        Beam_B1 = _Beams_Stiff
        Beam_B2 = _Beams_Vstiff
    End Sub
    Public Sub FileIO(prefix As String)
        LineIO(prefix & "_BeamGrid", BeamGrid, "Grid")
        LineIO(prefix & "_Length", Length, 0.0)
        LineIO(prefix & "_Width", Width, 0.0)
        LineIO(prefix & "_Spacing", Spacing, 0.0)
        LineIO(prefix & "_Fixity", Fixity, "Fixity_Fixed")

        ' The digit after the prefix keeps the two stiffeners' keys apart, so prefix "BS" yields
        ' "BS1_StiffRing_0_" and "BS2_StiffRing_0_".
        Beam_B1.FileIO(prefix & "1_StiffRing_0_")
        Beam_B2.FileIO(prefix & "2_StiffRing_0_")
    End Sub

End Class

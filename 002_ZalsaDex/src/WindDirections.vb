' Wind direction labels in three styles: relative to ridge or eave, transverse or longitudinal
' with torsional forms, and axis or angle keys prefixed "Wind Dir".
Partial Module PublicConst
    Structure WindDirections
        Public Const NormToRidge As String = "Normal to Ridge"
        Public Const ParToRidge As String = "Parallel to Ridge"
        ''' <summary>
        ''' Adds " -X" to ParToRidge's text, so ParToRidge is a prefix of this text.
        ''' </summary>
        Public Const ParToRidge1 As String = "Parallel to Ridge -X"
        Public Const NormToEave As String = "Normal to Eave"

        Public Const Transverse As String = "Transverse"
        Public Const Longitudinal As String = "Longitudinal"

        ''' <summary>
        ''' The torsional texts begin with their plain forms, so "Transverse" is a prefix of
        ''' "Transverse Torsional".
        ''' </summary>
        Public Const Transverse_Torsional As String = "Transverse Torsional"
        Public Const Longitudinal_Torsional As String = "Longitudinal Torsional"


        Public Const PosX As String = "Wind Dir +X"
        Public Const NegY As String = "Wind Dir -Y"
        Public Const NegX As String = "Wind Dir -X"
        Public Const PosY As String = "Wind Dir +Y"
        Public Const Deg0 As String = "Wind Dir 0 Deg"
        Public Const Deg180 As String = "Wind Dir 180 Deg"
        Public Const Deg90 As String = "Wind Dir 90 Deg"

    End Structure

End Module

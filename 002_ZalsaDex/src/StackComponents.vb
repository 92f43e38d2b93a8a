' Names of stack components: shell, refractory, piping, access, stiffeners, baseplate, flanges,
' guy wires, dampers, attachments, openings, loads, lining and floor. Many texts use "(s)" to
' cover one or several items.
Partial Module PublicConst
    Structure StackComponents
        Public Const Stack As String = "Stack"
        Public Const Refractory As String = "Refractory"
        Public Const Piping As String = "Piping"
        Public Const Ladders As String = "Ladder(s)"
        Public Const Platforms As String = "Platform(s)"
        Public Const StiffRings As String = "Stiffening Rings"
        Public Const VerStiffs As String = "Vertical Stiffeners"
        Public Const Baseplate As String = "Baseplate"
        Public Const StrucFlg As String = "Structural Flange(s)"
        Public Const GuyWires As String = "Guy Wire(s)"
        ''' <summary>
        ''' NozLoads ("Nozzle Loads") and NozzleLoad ("Nozzle Load(s)") below are distinct strings,
        ''' despite their similar names.
        ''' </summary>
        Public Const NozLoads As String = "Nozzle Loads"
        Public Const TMD_Moving As String = "TMD Moving Mass"
        ''' <summary>
        ''' TMD, TLD and Strakes have the same texts as the matching VortexDevice constants, so
        ''' values from either structure compare equal.
        ''' </summary>
        Public Const TMD As String = "Tuned Mass Damper"
        Public Const TLD As String = "Tuned Liquid Damper"
        Public Const Flare As String = "Flare"
        Public Const GenAttachUni As String = "General Attachment Uniform"
        Public Const GenAttachConc As String = "General Attachment Concentrated"
        Public Const Jacket As String = "Jacket"
        Public Const Strakes As String = "Helical Strakes"
        Public Const ExtLoad As String = "External Load(s)"
        Public Const GuyLugs As String = "Guy Lug(s)"
        Public Const Breach As String = "Breach(s)"
        Public Const Nozzle As String = "Nozzle(s)"
        Public Const NozzleLoad As String = "Nozzle Load(s)"
        Public Const Lining As String = "Lining"
        Public Const Floor As String = "Floor"
    End Structure
End Module

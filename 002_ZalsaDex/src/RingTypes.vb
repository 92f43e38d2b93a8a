Partial Module PublicConst
    ''' <summary>
    ''' Values are mixed-case labels; only StiffRing and GuyLug differ in wording from their names,
    ''' and the other four equal their names exactly.
    ''' </summary>
    Structure RingTypes

        Public Const Baseplate As String = "Baseplate"
        Public Const Flange As String = "Flange"
        ''' <summary>
        ''' GuyLug holds "Guy Wire Ring".
        ''' </summary>
        Public Const GuyLug As String = "Guy Wire Ring"
        Public Const StiffRing As String = "Stiff Ring"
        Public Const Breach As String = "Breach"
        Public Const Floor As String = "Floor"


    End Structure

End Module

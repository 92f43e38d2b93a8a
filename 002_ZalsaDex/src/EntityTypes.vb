Partial Module PublicConst
    ''' <summary>
    ''' Upper-case identifiers; LeaderAndText uses an underscore ("LEADER_AND_TEXT").
    ''' </summary>
    Structure EntityTypes
        ''' <summary>
        ''' All seven values are distinct, so any one constant can be told apart by its value alone.
        ''' </summary>
        Public Const Diameter As String = "DIAMETER"
        Public Const Radius As String = "RADIUS"
        Public Const Dimension As String = "DIMENSION"
        Public Const LeaderAndText As String = "LEADER_AND_TEXT"
        Public Const Solid As String = "SOLID"
        Public Const Line As String = "LINE"
        ''' <summary>
        ''' None is an ordinary non-empty string, so an equality test tells it apart from Nothing
        ''' and from an empty string.
        ''' </summary>
        Public Const None As String = "NONE"
    End Structure

End Module

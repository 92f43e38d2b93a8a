Partial Module PublicConst

    ''' <summary>
    ''' One label per weld-line shape. Single-letter names C, n and U hold the three channel labels.
    ''' </summary>
    Structure LineModulusTypes
        ''' <summary>
        ''' Values are readable phrases with spaces and mixed case, unlike the upper-case
        ''' identifiers in EntityTypes; all thirteen are distinct.
        ''' </summary>
        Public Const SingleVertical As String = "Single Vertical"
        Public Const DoubleVertical As String = "Double Vertical"
        Public Const DoubleHorizontal As String = "Double Horizontal"
        ''' <summary>
        ''' The three channel values differ only in the flange direction at the end: horizontal,
        ''' down or up.
        ''' </summary>
        Public Const C As String = "Channel Flanges Horizontal"
        Public Const n As String = "Channel Flanges Down"
        Public Const U As String = "Channel Flanges Up"
        Public Const Rectangle As String = "Rectangle"
        ''' <summary>
        ''' The T-shape values end in singular "Weld" and the I-shape values in plural "Welds", so
        ''' the text cannot be built from one pattern.
        ''' </summary>
        Public Const T_FlangeSingle As String = "T Shape Single Flange Weld"
        Public Const T_FlangeDouble As String = "T Shape Double Flange Weld"
        Public Const I_FlangeSingle As String = "I Shape Single Flange Welds"
        Public Const I_FlangeDouble As String = "I Shape Double Flange Welds"
        Public Const Circle As String = "Circle"
        Public Const Angle As String = "Angle Shape"

    End Structure

End Module

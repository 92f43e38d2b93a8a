' Labels choosing whether a building load case covers walls only or walls and roof.
Partial Module PublicConst

    Structure BuildingLoadCase
        Public Const WallsOnly As String = "Walls Only"
        Public Const WallsAndRoof As String = "Walls and Roof"
    End Structure

End Module

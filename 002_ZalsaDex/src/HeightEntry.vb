' Height reference choices: highest, mean or lowest.
Partial Module PublicConst
    Structure HeightEntry
        Public Const Highest = "Highest"
        Public Const Mean = "Mean"
        Public Const Lowest = "Lowest"
    End Structure
End Module

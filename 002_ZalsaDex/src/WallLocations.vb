Partial Module PublicConst
    Structure WallLocations
        Public Const NegY = "Wall_-Y" 'Normal to Eave
        Public Const PosY = "Wall_+Y" 'Normal to Eave
        Public Const NegX = "Wall_-X" 'Parallel to Eave
        Public Const PosX = "Wall_+X" 'Parallel to Eave

        ''' <summary>
        ''' Interior uses the "WallLocations." form rather than "Wall_".
        ''' </summary>
        Public Const Interior = "WallLocations.Interior"

    End Structure
End Module

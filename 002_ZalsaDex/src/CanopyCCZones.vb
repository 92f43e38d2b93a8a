' Canopy surface labels: upper, lower, or both surfaces in one abbreviated entry.
Partial Module PublicConst
    Structure CanopyCCZones
        Public Const Upper = "Upper Surface"
        Public Const Lower = "Lower Surface"
        Public Const UprLwr = "Upr & Lwr Surf"
    End Structure

End Module

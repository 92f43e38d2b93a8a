' Four seismic category labels, SC1 to SC4, each stored as its own name.
Partial Module PublicConst
    Structure NBCCSeismicCategories
        Public Const SC1 = "SC1"
        Public Const SC2 = "SC2"
        Public Const SC3 = "SC3"
        Public Const SC4 = "SC4"
    End Structure
End Module

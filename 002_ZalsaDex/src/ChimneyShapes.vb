' Display names for chimney cross-sections. Square shapes are split by wind direction and round
' shapes by surface roughness, so each text names one case.
Partial Module PublicConst
    Structure ChimneyShapes
        Public Const SquareNorm As String = "Square Wind Normal to Face"
        Public Const SquareDiag As String = "Square Wind on Diagonal"

        Public Const Oct As String = "Octagonal"
        Public Const Hex As String = "Hexagonal"
        Public Const RoundModerate As String = "Round Moderately Smooth"
        Public Const RoundRough As String = "Round Rough"
        Public Const RoundVeryRough As String = "Round Very Rough"

    End Structure

End Module

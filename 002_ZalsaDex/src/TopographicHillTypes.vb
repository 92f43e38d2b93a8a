' Hill shapes for topography: no obstruction, a 3-D axisymmetrical hill, or a 2-D ridge or
' escarpment.
Partial Module PublicConst

    Structure TopographicHillTypes
        Public Const None As String = "No Obstruction"
        Public Const Axisymmetric3D As String = "3-D Axisymetrical Hill"
        Public Const Ridge2D As String = "2-D RIDGE"
        Public Const Escarpment2D As String = "2-D ESCARPMENT"
    End Structure

End Module

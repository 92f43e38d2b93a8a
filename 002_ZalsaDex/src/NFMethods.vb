' Natural frequency methods written out as full descriptive text. The moment-resisting frame
' building kinds are nested in their own structure.
Partial Module PublicConst

    Structure NFMethods
        Public Const Manual As String = "Manually Enter Natural Frequency"
        Public Const Masonry As String = "Concrete or Masonry Shear Wall Building"
        Public Const Poles As String = "Cantilevered Masts or Poles of Uniform Cross Section"
        Public Const Tower As String = "Free-Standing Lattice Tower"
        Public Const Tank As String = "Storage Tank"

        Structure MomentResisting
            Public Const Steel As String = "Moment-Resisting-Frame Steel Building"
            Public Const Concrete As String = "Moment-Resisting-Frame Concrete Building"
            ''' <summary>
            ''' This text covers both steel and concrete, unlike the single-material Steel and
            ''' Concrete entries.
            ''' </summary>
            Public Const SteelConcrete As String = "Moment with other lateral-force-resisting system Steel & Concrete"
        End Structure

    End Structure

End Module

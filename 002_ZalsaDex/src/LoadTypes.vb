' Load type labels, one per load category plus None. Each text is the member name with spaces
' added, except Impact, which is stored as "Impact Load".
Partial Module PublicConst

    Structure LoadTypes
        Public Const None As String = "None"
        Public Const Dead As String = "Dead"
        Public Const Lining As String = "Lining"
        Public Const Pretension As String = "Pretension"

        Public Const Live As String = "Live"
        Public Const Operating As String = "Operating"
        Public Const ThermalHot As String = "Thermal Hot"
        Public Const ThermalCold As String = "Thermal Cold"

        Public Const Wind As String = "Wind"
        Public Const WindStatic As String = "Wind Static"

        Public Const Seismic As String = "Seismic"
        Public Const SeismicVertical As String = "Seismic Vertical"

        ''' <summary>
        ''' Because the text is just "Vortex", a prefix or substring check on it also matches
        ''' "Vortex Along" and "Vortex Fatigue".
        ''' </summary>
        Public Const Vortex As String = "Vortex" 'Vortex Cross Flow
        Public Const VortexAlong As String = "Vortex Along"
        Public Const VortexFatigue As String = "Vortex Fatigue"

        Public Const Pressure As String = "Pressure"
        Public Const Impact As String = "Impact Load"

    End Structure

End Module

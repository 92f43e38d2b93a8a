Namespace LugTypes
    ''' <summary>
    ''' Selects the weld-eccentricity and bolt-load formulas of a lug configuration.
    ''' </summary>
    Public Enum LugAnalysisTypes
        PltPar
        PltPer
        Pipe
        LugAnalysisType_FEAResultant
    End Enum
End Namespace

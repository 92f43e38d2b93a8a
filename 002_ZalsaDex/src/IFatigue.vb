''' <summary>
''' Splits the fatigue-standard contract in two. IFatigueStandardBase extends IUserInput with code
''' data, supporting info and fatigue stresses, and IFatigueStandard adds only prefix-based FileIO.
''' </summary>
Public Interface IFatigueStandard
    Inherits IFatigueStandardBase
    Sub FileIO(prefix As String)
End Interface

Public Interface IFatigueStandardBase
    Inherits IUserInput
    Property TyrsLife As Double
    Property CodeDesc As String
    Property Code_Fatigue As String
    ReadOnly Property DescriptionShort As String
    ReadOnly Property DescriptionLong As String
    ReadOnly Property InputEcho() As ClsOutput_Collection
    Property DynMode As ClsDynMode
    ''' <summary>
    ''' _WorstRisStresses is passed ByRef, so an implementation may replace the caller's collection
    ''' rather than only fill it.
    ''' </summary>
    Sub UpdateSupportingInfo(_RiserName As String, _FEA As ClsRisFEA, _PrimaryLoads As ClsLoadPrimary_Collection, _DynMode_Vortex As ClsDynMode, ByRef _WorstRisStresses As ClsWorstRisStress_Collection)
    Function FatigueStresses(TOCLevel As Integer) As OutputResult
End Interface

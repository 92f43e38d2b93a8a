' Splits the vortex standard contract in two. IVortexStandardBase is an IUserInput that carries
' the code choice, its switches, the dynamic mode, Vcrit and the number of modes. It also holds
' the arrangement and spacing, FEA data and a stiffening-ring check. Its static, fatigue and along
' load collections each have a matching output method and primary-load property. IVortexStandard
' adds prefix-based FileIO and an Analysis at a TOCLevel.
Imports ZalsaDex.Reports

Public Interface IVortexStandard
    Inherits IVortexStandardBase
    Sub FileIO(prefix As String)
    Function Analysis(TOCLevel As Integer) As ClsOutput_Collection

End Interface
Public Interface IVortexStandardBase
    Inherits IUserInput
    Sub ClearBackingFields()
    Property CodeDesc As String
    Property Code_Vortex As String
    ''' <summary>
    ''' These flags are declared as Units.Boolean rather than the built-in Boolean, so implementers
    ''' must return that type.
    ''' </summary>
    Property Disable_Vortex As Units.Boolean
    Property ShowAllCases As Units.Boolean
    Function GetNCycles() As Parameter
    ReadOnly Property DescriptionShort As String
    ReadOnly Property DescriptionLong As String
    ReadOnly Property DescriptionBasis As String
    ReadOnly Property InputEcho() As ClsOutput_Collection

    Property DynMode As ClsDynMode
    Property Vcrit As Double
    Property NumOfModes_Vortex As Integer

    ''' <summary>
    ''' These three load collections pair by name with the three output methods and the three
    ''' primary-load properties below.
    ''' </summary>
    Property StaticLoads As ClsMembJointLoad_Collection
    Property FatigueLoads As ClsMembJointLoad_Collection
    Property AlongLoads As ClsMembJointLoad_Collection
    Function StaticLoadsOutput() As ClsOutput_Collection
    Function FatigueLoadsOutput() As ClsOutput_Collection
    Function AlongLoadsOutput() As ClsOutput_Collection
    ReadOnly Property StaticLoadsPrimary As ClsLoadPrimary
    ReadOnly Property FatigueLoadsPrimary As ClsLoadPrimary
    ReadOnly Property AlongLoadsPrimary As ClsLoadPrimary
    Function StiffeningRingDynamic(_TOCLevel As Integer) As OutputResult
    Property FEA As ClsRisFEA
    Sub UpdateSupportingInfo(_RiserName As String, _FEA As ClsRisFEA, _DynMode As ClsDynMode)
    Property Arrangement As String
    Property Spacing As Double

End Interface

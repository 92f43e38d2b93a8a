' Splits the stack wind standard contract in two. IStackWindStandardBase is an IUserInput that
' carries the code description, wind basis, dynamic mode, and static and dynamic wind load
' collections with their output methods. It also holds the pressure lists and the FEA and element
' data the loads are worked from. IStackWindStandard adds only prefix-based FileIO, so code that
' reads loads can depend on the base interface alone.
Imports ZalsaDex.Reports

Public Interface IStackWindStandard
    Inherits IStackWindStandardBase
    Sub FileIO(prefix As String)

End Interface
Public Interface IStackWindStandardBase
    Inherits IUserInput
    Property CodeDesc As String
    Property Code_Wind As String
    ReadOnly Property DescriptionShort As String
    ReadOnly Property DescriptionLong As String
    ReadOnly Property DescriptionBasis As String

    ReadOnly Property InputEcho() As ClsOutput_Collection
    ReadOnly Property Basis As ClsWindConversion
    Property DynMode As ClsDynMode

    Property WindLoads As ClsMembJointLoad_Collection
    Property WindLoadsStatic As ClsMembJointLoad_Collection
    ''' <summary>
    ''' WindPress and List_qz hold untyped Object elements, so readers must cast each item
    ''' themselves.
    ''' </summary>
    Property WindPress As List(Of Object)
    Property List_qz As List(Of Object)
    Function WindLoadsOutput(FEA As ClsRisFEA) As ClsOutput_Collection
    Function WindLoadsStaticOutput(FEA As ClsRisFEA) As ClsOutput_Collection
    Property FEA As ClsRisFEA
    Property RisElems As ClsRisElem_Collection
    ''' <summary>
    ''' OverallHt_ft and WindElev_ft default to 0, so a caller can pass the diameter alone.
    ''' </summary>
    Function ShapeFactorCylinder(OD_ft As Double, Optional OverallHt_ft As Double = 0, Optional WindElev_ft As Double = 0) As Parameter
    Function Calc_Wind_Press(_Riser As ClsRiser, _FEA As ClsRisFEA, IsLined As Boolean, Dummy As Boolean, _DynMode As ClsDynMode) As ClsOutput_Collection

End Interface

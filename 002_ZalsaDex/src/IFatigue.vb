''' <summary>
''' Adds FileIO, keyed by a prefix, on top of the base data contract.
''' </summary>
Public Interface IFatigueStandard
    Inherits IFatigueStandardBase
    Sub FileIO(prefix As String)
End Interface

Public Interface IFatigueStandardBase
    Inherits IUserInput
    Property TyrsLife As Double
    Property CodeDesc As String
    ReadOnly Property DescriptionShort As String
    ReadOnly Property DescriptionLong As String
    Property DynMode As ClsDynMode
    ''' <summary>
    ''' Returns an OutputResult, not a plain output collection.
    ''' </summary>
    Function FatigueStresses(TOCLevel As Integer) As OutputResult
End Interface

Imports ZalsaDex.Reports
Public Interface IStressStandard
    Inherits IStressStandardBase
    Sub FileIO(prefix As String)

End Interface

Public Interface IStressStandardBase
    Inherits IUserInput
    Property CodeDesc As String
    ReadOnly Property DescriptionShort As String
    ReadOnly Property DescriptionLong As String
    ReadOnly Property DescriptionBasis As String
    ReadOnly Property InputEcho() As ClsOutput_Collection
    ''' <summary>
    ''' Both the multiple and the spacing are settable, and nothing here keeps them consistent.
    ''' </summary>
    Property FlangeMaxBoltSpacingMultiple As Double
    Property FlangeMaxBoltSpacing As Double

    Function MinimumThicknessAndStiffeners(TOCLevel As Integer) As OutputResult
    Function StiffeningRingStatic(TOCLevel As Integer) As OutputResult
    ''' <summary>
    ''' Three checks return OutputResult, but AllowableStresses returns a plain output collection.
    ''' </summary>
    Function AllowableStresses(TOCLevel As Integer) As ClsOutput_Collection
    Function ActualStresses(TOCLevel As Integer) As OutputResult
End Interface

''' <summary>
''' An IUserInput that also supports a parameterless Refresh call.
''' </summary>
Public Interface IUserInputBatchPost
    Inherits IUserInput
    Sub Refresh()
End Interface

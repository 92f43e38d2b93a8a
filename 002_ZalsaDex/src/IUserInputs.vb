''' <summary>
''' A list of IUserInput rows that the grid forms edit.
''' </summary>
Public Interface IUserInputs
    Inherits IList, IValidation, IUserControl
End Interface

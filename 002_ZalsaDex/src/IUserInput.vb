''' <summary>
''' A class whose inputs the input forms list, validate and echo.
''' </summary>
Public Interface IUserInput
    Inherits IHelp, IValidation, IUserControl
    ReadOnly Property UserInput As IEnumerable(Of IEntry)
End Interface

''' <summary>
''' Validation contract for an IParent. Errors are collected per property name in a dictionary.
''' GetSubErrors pulls errors in from sub-items, AddIssue records single issues with a severity, and
''' Validate and ValidateSubItems run the checks.
''' </summary>
Public Interface IValidation
    Inherits IParent
    Property Header As String
    ReadOnly Property MeasurementsList As List(Of IEntry)
    Property Validation As ValidationClass
    Property DisableValidation As Boolean
    ReadOnly Property HasErrors As Boolean
    ReadOnly Property HasErrorType(severity As Severity) As Boolean
    ReadOnly Property PropertyCustomErrors As Dictionary(Of String, List(Of CustomErrorType))
    Sub ClearCollectionErrorsAll()
    Sub GetSubErrors(sourceErrors As Dictionary(Of String, List(Of CustomErrorType)), propertyName As String, header As String, Optional globalValidation As Boolean = True)
    ''' <summary>
    ''' By default an issue is an Error with no header, is not a collection error, and takes part in
    ''' global validation.
    ''' </summary>
    Sub AddIssue(propertyName As String, errorMessage As String, Optional severity As Severity = Severity.Error, Optional header As String = "", Optional collectionError As Boolean = False, Optional globalValidation As Boolean = True)
    Sub Validate()
    Sub ValidateSubItems()
    Function Edit() As Boolean
    Function ErrorColor() As System.Windows.Media.Brush
End Interface

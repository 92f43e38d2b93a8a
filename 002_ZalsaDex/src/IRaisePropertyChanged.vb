''' <summary>
''' Contract to raise a named property-changed notification and to raise the save button separately.
''' </summary>
Public Interface IRaisePropertyChanged
    Sub RaisePropertyChanged(name As String)
    Sub RaiseSaveButton()
End Interface

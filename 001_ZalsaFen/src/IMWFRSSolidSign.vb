''' <summary>
''' Solid-sign MWFRS contract with a single parameterless output method.
''' </summary>
Public Interface IMWFRSSolidSign
    Function Generate_Output() As ZalsaDex.ClsOutput_Collection
End Interface

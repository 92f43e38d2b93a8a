''' <summary>
''' Produces a ClsOutput_Collection report for the given global units text.
''' </summary>
Public Interface IOutputCollection
    Function Generate_Output(UnitsGlobal As String) As ClsOutput_Collection
End Interface

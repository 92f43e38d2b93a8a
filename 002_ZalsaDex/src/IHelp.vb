''' <summary>
''' Builds help output as a ClsOutput_Collection, with an optional contents level and header
''' alignment, centred by default.
''' </summary>
Public Interface IHelp
    ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection
End Interface

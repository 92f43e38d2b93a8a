''' <summary>
''' Contract to update a wind area and report it as an output collection at a TOCLevel.
''' </summary>
Public Interface IWindArea
    Sub UpdateWindArea()
    Function OutputWindArea(TOCLevel As Integer) As ClsOutput_Collection
End Interface

Imports ZalsaDex
Imports System.Drawing

''' <summary>
''' Members every CC part shares: its method, zone names, detailed and not-applicable tables built
''' from a ClsCC_Collection, input echoes, an image and the wall-elevation flag.
''' </summary>
Public Interface ICCPart
    Property Method As ClsMethod
    Function GetZones() As IEnumerable(Of String)
    Function BuildTableDetailed(CCLoc As ClsCC_Collection) As ClsOutput_Collection
    Function InputEcho() As ClsOutput_Collection
    Function CC_Image() As Image
    Function InputEchoParameters() As Entries
    Property UseElevationOnWalls As Boolean
    Function Zones_Not_Applicable(CC_Col As ClsCC_Collection) As ClsOutput_Collection
End Interface

' Combines base, user-input and user-control contracts and adds panels, input echo, prefixed file
' I/O and elevations.
Imports ZalsaDex
Imports ZalsaDex.Units
Public Interface IStructure
    Inherits IStructureBase, IUserInput, IUserControl
    'Properties & Functions

    'Common Input, Output & Files
    Function Panels() As ClsPanel_Collection
    Function InputEcho() As ClsOutput_Collection
    Sub FileIO(prefix As String)
    Function Struc_Elev_List() As IEnumerable(Of Double)


End Interface

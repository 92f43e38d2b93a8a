' Extends ICCPart with the members common to each CC part type: warnings, special notes, figure
' name, overhang pressure, per-zone figures with their result text, and appurtenance figures.
Imports ZalsaDex
Imports ZalsaDex.Units
Imports System.Collections
Imports System.Collections.Generic
Public Interface ICC_Base
    Inherits ICCPart

    'Functions
    Function GetWarnings() As ClsWarning_Collection
    Function SpecialNotesIEntry() As IEnumerable(Of IEntry)
    Function Figure() As String
    Function PressureOverhang(CC As ClsCC, IsUplift As Boolean) As WindPress
    Function GetFigure(zone As String) As CCFigureBase
    Function GetFigureResults(zone As String) As IEnumerable(Of String)

    'Gets and Sets
    ReadOnly Property AppurtenanceFigures As CC_PartFigureBase
End Interface

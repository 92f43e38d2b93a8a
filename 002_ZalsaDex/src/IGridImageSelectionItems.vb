' Contracts for an item that carries grid selection settings, and for a generic owner of an image
' selection grid with save, reset and notes.
Imports System.Windows.Controls

Public Interface IGridImageSelectionItem
    Property GridSelectItem As GridSelectImageSettings
End Interface

Public Interface IGridImageSelectionItems(Of T)
    Sub SaveSelectGrid()
    Sub ResetSelectGrid()
    ReadOnly Property SelectGrid As ImageSelectionGrid
    Property Notes As String

End Interface

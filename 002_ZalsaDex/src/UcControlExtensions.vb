' SelectionBase is a serializable observable collection of selectable grid items. It remembers a
' committed CurrentItem and lazily builds one ImageSelectionGrid bound to itself. The grid's
' SelectedItem holds the pending choice. SaveSelectGrid commits that choice into CurrentItem, and
' ResetSelectGrid puts the committed one back on the grid. CurrentItem can also be chosen by key
' or by display text. GridSelectImageSettings carries the key, text, tooltip and image path for
' one entry.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls

<Serializable>
Public Class SelectionBase(Of T As IGridImageSelectionItem)
    Inherits ObservableCollection(Of T)
    Implements IGridImageSelectionItems(Of T)

    Public Property Notes As String Implements IGridImageSelectionItems(Of T).Notes

    Public Property ButtonHeaderText As String
    Public Property CurrentItem As T

    ''' <summary>
    ''' The grid is left out of serialization; after deserialization the getter below builds a fresh
    ''' one bound to this collection.
    ''' </summary>
    <NonSerialized()>
    Private _SelectGrid As ImageSelectionGrid
    Public ReadOnly Property SelectGrid As ImageSelectionGrid Implements IGridImageSelectionItems(Of T).SelectGrid
        Get
            If _SelectGrid Is Nothing Then
                _SelectGrid = New ImageSelectionGrid With {.ItemsSource = Me, .SelectedItem = CurrentItem}
            End If
            ' Puts the committed item back on the grid whenever the grid has lost its selection,
            ' for example after its items were replaced.
            If _SelectGrid.SelectedItem Is Nothing And CurrentItem IsNot Nothing Then _SelectGrid.SelectedItem = CurrentItem
            Return _SelectGrid
        End Get
    End Property

    ''' <summary>
    ''' Scans every item without stopping, so with duplicate keys the last match wins; no match
    ''' leaves CurrentItem unchanged.
    ''' </summary>
    Public Sub UpdateSelectedItemByKey(key As String)
        For Each item As IGridImageSelectionItem In Items
            If item.GridSelectItem.Key = key Then
                CurrentItem = item
            End If
        Next
    End Sub
    Public Overridable Sub UpdateSelectedItem(name As String)
        For Each item As IGridImageSelectionItem In Items
            If item.GridSelectItem.Text = name Then
                CurrentItem = item
            End If
        Next
    End Sub
    Public Sub SaveSelectGrid() Implements IGridImageSelectionItems(Of T).SaveSelectGrid
        CurrentItem = SelectGrid.SelectedItem
    End Sub
    Public Sub ResetSelectGrid() Implements IGridImageSelectionItems(Of T).ResetSelectGrid
        SelectGrid.SelectedItem = CurrentItem
    End Sub
    ''' <summary>
    ''' Requires CurrentItem to be set; it returns the text shown for the committed item.
    ''' </summary>
    Public Function GetButtonText() As String
        Return CurrentItem.GridSelectItem.Text
    End Function
End Class

<Serializable>
Public Class GridSelectImageSettings
    Public Property Key As String
    Public Property Text As String
    Public Property ToolTip As String
    Public Property ImageSource As String

    Public Sub New()

    End Sub
    ''' <summary>
    ''' Leaves Key as Nothing, so entries built this way are found by text rather than by key.
    ''' </summary>
    Public Sub New(_Text As String, _ToolTip As String, _ImageSource As String)
        Text = _Text
        ToolTip = _ToolTip
        ImageSource = _ImageSource
    End Sub
    Public Sub New(_Key As String, _Text As String, _ToolTip As String, _ImageSource As String)
        Key = _Key
        Text = _Text
        ToolTip = _ToolTip
        ImageSource = _ImageSource
    End Sub

End Class

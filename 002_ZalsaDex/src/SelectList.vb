''' <summary>
''' A List that tracks one selected item. Setting SelectedItem throws ArgumentException unless the
''' list contains the value. Setting SelectedIndex accepts only 0 to Count-1 and stores the item at
''' that index. Reading SelectedIndex returns IndexOf of the stored item, so it gives the first
''' equal item's position, or -1 once that item has left the list.
''' </summary>
Public Class SelectList(Of T)
    Inherits System.Collections.Generic.List(Of T)
    Private _SelectedItem As T
    Public Property SelectedItem As T
        Get
            Return Me._SelectedItem
        End Get
        Set(value As T)
            If Contains(value) Then
                Me._SelectedItem = value
            Else
                Throw New ArgumentException("SelectList does not contain the SelectedItem.")
            End If
        End Set
    End Property
    Public Property SelectedIndex As Integer
        Get
            Return IndexOf(_SelectedItem)
        End Get
        Set(value As Integer)
            If value >= 0 AndAlso value < Count Then
                Me._SelectedItem = Item(value)
            Else
                Throw New IndexOutOfRangeException("The SelectIndex(" & value.ToString() & ") is out of the allowable range of (0 - " & (Count - 1).ToString() & ").")
            End If
        End Set
    End Property
End Class

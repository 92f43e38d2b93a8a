Imports System.Windows

<Serializable>
Public Class ImageSelectionGrid
    Public Property ItemsSource As IEnumerable

    ''' <summary>
    ''' Reads and writes go straight to the inner list box, so no separate copy of the selection
    ''' exists.
    ''' </summary>
    Public Property SelectedItem As Object
        Get
            Return itemsCtrl.SelectedItem
        End Get
        Set(value As Object)
            itemsCtrl.SelectedItem = value
        End Set
    End Property
    Public Sub New()
        InitializeComponent()
        ' The XAML binds to ItemsSource on this control itself, so the DataContext must be this
        ' instance.
        Me.DataContext = Me
    End Sub

End Class

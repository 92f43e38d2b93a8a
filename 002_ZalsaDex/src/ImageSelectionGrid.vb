Imports System.Windows

<Serializable>
Public Class ImageSelectionGrid
    ''' <summary>
    ''' Set after the constructor (New ImageSelectionGrid With {.ItemsSource = ...}), when the XAML
    ''' binding has already read the empty value, so it goes straight to the inner list box too.
    ''' </summary>
    Public Property ItemsSource As IEnumerable
        Get
            Return itemsCtrl.ItemsSource
        End Get
        Set(value As IEnumerable)
            itemsCtrl.ItemsSource = value
        End Set
    End Property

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

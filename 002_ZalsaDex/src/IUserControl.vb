''' <summary>
''' Contract that exposes a WPF UserControl, a ShowUC flag, and an event named VisibilityChanged.
''' </summary>
Public Interface IUserControl
    ReadOnly Property UserControl As System.Windows.Controls.UserControl
    Property ShowUC As Boolean
    Event VisibilityChanged As EventHandler
End Interface

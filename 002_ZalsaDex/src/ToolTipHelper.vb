Imports System.ComponentModel

Public Module ToolTipModule

    ''' <summary>
    ''' One shared settings instance. Bindings can target it and follow its PropertyChanged
    ''' notifications.
    ''' </summary>
    Public Property TT As ToolTipSettings = New ToolTipSettings

End Module
Public NotInheritable Class ToolTipSettings
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Private _isToolTipEnabled As Boolean = True

    Public Property IsToolTipEnabled As Boolean
        Get
            Return _isToolTipEnabled
        End Get
        Set(value As Boolean)
            _isToolTipEnabled = value
            ' The event is raised on every set, even when the value does not change. The name
            ' string must match the property name exactly for bound targets to refresh.
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("IsToolTipEnabled"))
        End Set
    End Property

End Class

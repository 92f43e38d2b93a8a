Partial Public Class UCEyeshot3D
    ''' <summary>
    ''' Set by the windows that host the control (WPFUserInputEyeshot.xaml); this control has no
    ''' close, floating or min/max buttons of its own, so the values are only kept.
    ''' </summary>
    Public Property ButtonClosedVisibility As Visibility
    Public Property ButtonFloatingVisibility As Visibility
    Public Property ButtonMinMaxHide As Visibility
    Public Property ButtonMinMaxVisibility As Visibility
End Class

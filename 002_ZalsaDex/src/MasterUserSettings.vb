''' <summary>
''' Hold single app-wide user and path settings objects as module properties.
''' </summary>
Public Module MasterUserSettings
    Public Property UserSettings As New ClsUserSettings
End Module

Public Module MasterPathSettings
    Public Property PathSettings As New ClsPathSettings
End Module

''' <summary>
''' Serializable collection of stiffener orientations; all behavior comes from its base.
''' </summary>
<Serializable>
Public Class ClsVerStiffManualOrientation_Collection
    Inherits WPFNotificationsCollectionBase(Of ClsVerStiffManualOrientation)
    Implements IUserInputs

    Public Sub New()
    End Sub

End Class

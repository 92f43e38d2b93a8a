Imports System.Windows

''' <summary>
''' spud file updater item
''' </summary>
Public Class FileIOUpdaterItem
    ''' <summary>
    ''' spud file version number
    ''' </summary>
    Public Property NewVersionID As String
    ''' <summary>
    ''' Revised version ID, set only by the constructor.
    ''' </summary>
    Public Property RevisedVersionID As String
    ''' <summary>
    ''' spud file updater method
    ''' </summary>
    Public Updater As FileIOUpdaterDelegate
    Sub New(_NewVersionID As String, _updater As FileIOUpdaterDelegate, Optional _RevisedVersionID As String = Nothing)
        Me.NewVersionID = _NewVersionID
        ' When ValretroFunctions.IsBlank accepts the revised ID, the new version ID is used instead.
        Me.RevisedVersionID = If(ValretroFunctions.IsBlank(_RevisedVersionID), _NewVersionID, _RevisedVersionID)
        Me.Updater = _updater
    End Sub
End Class

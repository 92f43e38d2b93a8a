' Edits a user-input object in a modal window that works on a deep copy, so edits reach the
' caller's object only through UpdateFrom after a save. The constructor shows the dialog and
' copies values back once it closes; Edit wraps this and returns whether it was saved.
Imports System.Windows
Imports System.Windows.Controls

Partial Public Class WPFFlare

    Private Property Saved As Boolean = False
    Private Property UserInputClone As IUserInput

    Public Sub New(ByRef UserInputClass As IUserInput)
        InitializeComponent()

        'create a deep copy
        UserInputClone = UserInputClass.DeepCloneObject()
        Me.DataContext = UserInputClone
        Dim ucUserInput As New UCUserInput(UserInputClone, "Parameters", "Description", "Value", "Units", True, True, True, True, 10)

        GridUC.Children.Add(ucUserInput)
        ButtonBar.UserInput = UserInputClass

        ' ShowDialog blocks inside the constructor, so Saved is final once New returns.
        Me.ShowDialog()
        Saved = ButtonBar.Saved
        'save
        If Saved Then
            UserInputClass.UpdateFrom(UserInputClone, True)
        End If


    End Sub

    Public Shared Function Edit(ByRef UserInputClass As IUserInput) As Boolean
        Try
            Dim frm As New WPFFlare(UserInputClass)
            Return frm.Saved
        Catch ex As Exception
            ' Errors from building or showing the window are reported and counted as not saved.
            WPFError.ShowMessage(ex)
            Return False
        End Try
    End Function

End Class

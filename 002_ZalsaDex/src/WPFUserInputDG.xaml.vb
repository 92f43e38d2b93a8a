' Shows a single UCUserInputDG in a modal window, with the title, size and owner passed in by the
' caller. Edit logs the call and builds the window, whose constructor blocks in ShowDialog. It
' then returns the grid control's Saved flag. On any exception it logs the message, reports it and
' returns False.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Public Class WPFUserInputDG

    Private ReadOnly Property UserInputDG As UCUserInputDG

    Public Sub New(ByRef userInputClass As IUserInputs, windowTitle As String, minWidth As Double, minHeight As Double,
                   ShowButtons As Boolean, ShowControls As Boolean, readOnlyForm As Boolean, Optional Owner As Window = Nothing)
        InitializeComponent()

        _UserInputDG = New UCUserInputDG(userInputClass, ShowButtons, ShowControls, readOnlyForm)

        Grid.SetRow(UserInputDG, 0)
        Grid.SetColumn(UserInputDG, 1)
        GridUC.Children.Add(UserInputDG)

        Title = windowTitle
        Me.MinHeight = minHeight
        Me.MinWidth = minWidth
        Height = minHeight
        Width = minWidth
        Me.Owner = Owner
        ' Blocks until the window closes, so Edit reads Saved only after the user is done.
        Me.ShowDialog()

    End Sub

    Public Shared Function Edit(ByRef userInputClass As IUserInputs, windowTitle As String, Optional minWidth As Double = 500, Optional minHeight As Double = 450,
                    Optional ShowControls As Boolean = True, Optional readOnlyForm As Boolean = False, Optional Owner As Window = Nothing) As Boolean
        Try
            ValretroLog.ValretroLogAppend($"Edit: {windowTitle} for {userInputClass.GetType}", False)
            ' Edit always passes True for ShowButtons.
            Dim dialog As New WPFUserInputDG(userInputClass, windowTitle, minWidth, minHeight, True, ShowControls, readOnlyForm, Owner)
            Return dialog.UserInputDG.Saved
        Catch ex As Exception
            ValretroLog.ValretroLogAppend($"Error with WPF UserInput DG: {windowTitle} for {userInputClass.GetType}", False)
            ValretroLog.ValretroLogAppend(ex.Message, False)
            WPFError.ShowMessage(ex)
            Return False
        End Try
    End Function


    Private Sub WPFUserInputDG_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' The minimum size set in the constructor is only the starting size; once loaded, the
        ' window resizes to fit its content.
        SizeToContent = SizeToContent.WidthAndHeight
    End Sub


End Class

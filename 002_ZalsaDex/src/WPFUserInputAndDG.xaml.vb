' Shows a modal dialog that edits one IUserInput and one IUserInputs collection together. The
' constructor snapshots the single input, lays out the input, grid and button controls, and then
' blocks in ShowDialog. If the button bar does not report a save, it restores the snapshot and
' cancels the grid. Edit wraps this and returns the shared Saved flag.
Imports System.Windows
Imports System.Windows.Controls

Public Class WPFUserInputAndDG

    Private ReadOnly Property UCUserInputsDG As UCUserInputDG

    Private ReadOnly Property UCUserInputs As UCUserInput

    Private ReadOnly Property ButtonBar As UCButtonBar

    ''' <summary>
    ''' Shared, so it holds the result of the most recently closed dialog, not a per-instance value;
    ''' Edit reads it straight after construction.
    ''' </summary>
    Public Shared Property Saved As Boolean

    Private Property UserInput As IUserInput

    Private Property UserInputDG As IUserInputs

    Private Property UserInputClone As IUserInput

    Public Sub New(ByRef _userInput As IUserInput, ByRef _userInputDG As IUserInputs, windowTitle As String, minWidth As Double, minHeight As Double, ShowControls As Boolean,
                   Optional DescCol0 As String = "Parameters", Optional DescCol1 As String = "Description", Optional DescCol2 As String = "Value", Optional DescCol3 As String = "Units",
                Optional VisibleCol0 As Boolean = True, Optional VisibleCol1 As Boolean = True, Optional VisibleCol2 As Boolean = True, Optional VisibleCol3 As Boolean = True)
        InitializeComponent()

        ' The clone is taken before any control is built on UserInput, so it is the state restored
        ' on cancel.
        UserInputClone = _userInput.Clone
        UserInputDG = _userInputDG
        UserInput = _userInput

        AddHandler UserInput.VisibilityChanged, AddressOf UpdateDG

        ' Lets the collection show or hide its grid while the dialog is open; Window_Closed
        ' removes this handler again.
        AddHandler UserInputDG.VisibilityChanged, AddressOf UpdateDGVisibility

        _UCUserInputsDG = New UCUserInputDG(UserInputDG, False, ShowControls, False)

        _UCUserInputs = New UCUserInput(UserInput, DescCol0, DescCol1, DescCol2, DescCol3, VisibleCol0, VisibleCol1, VisibleCol2, VisibleCol3, 10)

        _ButtonBar = New UCButtonBar() With {
            .UserInput = UserInput
        }

        ' Child order matters: UCUserInputs is added before UCUserInputsDG, and UpdateDGVisibility
        ' finds the grid by index 1 in GridUC.Children.
        Grid.SetRow(UCUserInputs, 1)
        Grid.SetColumn(UCUserInputs, 0)
        GridUC.Children.Add(UCUserInputs)
        Grid.SetRow(UCUserInputsDG, 3)
        Grid.SetColumn(UCUserInputsDG, 0)
        GridUC.Children.Add(UCUserInputsDG)

        Grid.SetRow(ButtonBar, 4)
        Grid.SetColumn(ButtonBar, 0)
        GridUC.Children.Add(ButtonBar)

        Title = windowTitle
        Me.MinHeight = minHeight
        Me.MinWidth = minWidth
        Height = minHeight
        Width = minWidth

        ' Applies the collection's ShowUC state once before the window appears, because no
        ' VisibilityChanged event may fire at all.
        UpdateDGVisibility(Me, Nothing)
        UpdateSaveBinding()
        ' ShowDialog blocks until the window closes, so the lines below run only after the user
        ' has finished.
        ShowDialog()

        Saved = ButtonBar.Saved
        ' When ButtonBar.Saved is false, UserInput is reset from the clone and the grid control is
        ' asked to undo its own edits.
        If Not Saved Then
            UserInput.UpdateFrom(UserInputClone, True)
            UCUserInputsDG.Cancel()
        End If
    End Sub

    Private Sub Window_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        RemoveHandler UserInput.VisibilityChanged, AddressOf UpdateDG
        RemoveHandler UserInputDG.VisibilityChanged, AddressOf UpdateDGVisibility
    End Sub

    Public Sub UpdateDGVisibility(sender As Object, e As EventArgs)
        GridUC.Children.Item(1).Visibility = UserInputDG.ShowUC.ToVisibility
    End Sub

    Public Sub UpdateDG(sender As Object, e As EventArgs)
    End Sub

    Public Shared Function Edit(ByRef userInputClass As IUserInput, ByRef userInputDGClass As IUserInputs, windowTitle As String,
                                Optional minWidth As Double = 500, Optional minHeight As Double = 450, Optional ShowControls As Boolean = True,
                                Optional DescCol0 As String = "Parameters", Optional DescCol1 As String = "Description", Optional DescCol2 As String = "Value", Optional DescCol3 As String = "Units",
                   Optional VisibleCol0 As Boolean = True, Optional VisibleCol1 As Boolean = True, Optional VisibleCol2 As Boolean = True, Optional VisibleCol3 As Boolean = True) As Boolean

        Try
            Dim dialog As New WPFUserInputAndDG(userInputClass, userInputDGClass, windowTitle, minWidth, minHeight, ShowControls, DescCol0, DescCol1, DescCol2, DescCol3,
                                           VisibleCol0, VisibleCol1, VisibleCol2, VisibleCol3)
            ' The constructor has already shown and closed the dialog, so Saved now holds this
            ' edit's outcome.
            Return Saved
        Catch ex As Exception
            ' Any exception, whether from building the window or raised while it runs, is reported
            ' and counted as not saved.
            WPFError.ShowMessage(ex)
            Return False
        End Try

    End Function

    Private Sub UpdateSaveBinding()
        SaveButtonHelper.SaveButtonBinding(ButtonBar.SaveButton, {UserInput, UserInputDG})
    End Sub

End Class

' Modal dialog for editing an IUserInput as a Stiffener. It works on a clone, so the original
' changes only when the dialog is saved. The constructor itself shows the dialog and copies the
' clone back afterwards. Each ModelUpdated event from the stiffener redraws the 2D design view.
' Edit wraps construction and reports errors.
Imports System.Windows

Public Class WPFStiffener : Inherits Window
    Private Property UserInputClone As IUserInput
    Private Property Stiffener As Stiffener

    Sub New(ByRef UserInputClass As IUserInput, Optional Owner As Window = Nothing)
        InitializeComponent()

        ' Edits go to the clone, so closing without saving leaves the caller's object unchanged.
        UserInputClone = UserInputClass.Clone
        Me.DataContext = UserInputClone

        Dim u = UserInputClass.Parent

        Dim UC = New UCUserInput(UserInputClone, "Parameters", "Description", "Value", "Units", True, True, True, True, 10)
        GridUC.Children.Add(UC)

        ' The input must really be a Stiffener. Otherwise this conversion throws, and Edit shows
        ' the error and returns False.
        Stiffener = UserInputClone
        ' Gives the clone the original's Parent before any redraw uses it.
        Stiffener.Parent = u

        AddHandler Stiffener.ModelUpdated, AddressOf ModelUpdate

        Title = "Stiffener Selection"
        MinHeight = 850.0
        MinWidth = 850.0
        Height = MinHeight
        Width = MinWidth
        Me.Owner = Owner

        ' Blocks until the dialog closes. Only after that does the Saved flag decide whether the
        ' original is updated and revalidated.
        Me.ShowDialog()
        If ButtonBar.Saved Then
            UserInputClass.UpdateFrom(UserInputClone, True)
            UserInputClass.Validate()
        End If
    End Sub

    Private Sub Window_Closed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Closed
        RemoveHandler Stiffener.ModelUpdated, AddressOf ModelUpdate
    End Sub

    Public Shared Function Edit(ByRef UserInputClass As IUserInput, Optional Owner As Window = Nothing) As Boolean
        Try
            Dim WPF As New WPFStiffener(UserInputClass, Owner)
            Return WPF.ButtonBar.Saved
        Catch ex As Exception
            WPFError.ShowMessage(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Drawing failures are only logged, so a bad model does not interrupt editing.
    ''' </summary>
    Private Sub ModelUpdate()
        Try
            Stiffener.Entities2D(Eyeshot2D.VPDesign)
        Catch ex As Exception
            ValretroLogAppend("WPFGuyLug Model Drawing Error Start:", False)
            ValretroLogAppend(ex.Message.ToString, False)
            ValretroLogAppend("WPFGuyLug Model Drawing Error End", False)
        End Try
    End Sub

    Private Sub WPFStiffener_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Me.SizeToContent = System.Windows.SizeToContent.WidthAndHeight
        ' The viewport control must exist before the first ModelUpdate draws into it.
        Eyeshot2D.VPDesign.CreateControl()
        Eyeshot2D.ShowOriginAndCoordinates()
        ModelUpdate()
    End Sub

    Private Sub BtnPrintForm_Click(sender As Object, e As RoutedEventArgs) Handles BtnPrintForm.Click
        PrintEyeshotForm(Window1, Eyeshot2D.VPDesign, PictureBox1, Eyeshot2D)
    End Sub

End Class

Imports System.Windows
Imports devDept.Eyeshot.Control

Imports ZalsaDex.WPFNotificationsBase

''' <summary>
''' Lógica de interacción para WPFGuyLug.xaml
''' </summary>
Partial Public Class WPFGuyLug
    Private Property Saved As Boolean = False

    Private Property UserInputClone As IUserInput

    Private Property GuyLugModel As ClsGuyLug

    Public Sub New(ByRef UserInputClass As IUserInput)

        InitializeComponent()
        '... Create a clone copy so the changes on the form are not permanent unless SAVED is selected
        UserInputClone = UserInputClass.Clone
        DataContext = UserInputClone
        '... Add the User Control with the titles
        GridUC.Children.Add(New UCUserInput(UserInputClone, "Parameters", "Description", "Value", "Units", True, True, True, True))
        ButtonBar.UserInput = UserInputClass
        '... Add necessary handlers so that changes to properties automatically update the screen
        GuyLugModel = CType(UserInputClone, ClsGuyLug)
        AddHandler GuyLugModel.ModelUpdated, AddressOf ModelUpdate

        '... Show the form modally
        Me.ShowDialog()

        '... Check for changes that we want to keep
        Saved = ButtonBar.Saved
        ' ByRef lets the caller's reference point at the edited clone; if the form is not saved,
        ' the caller keeps its original object untouched.
        If Saved Then UserInputClass = UserInputClone

    End Sub

    Private Sub Window_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        RemoveHandler GuyLugModel.ModelUpdated, AddressOf ModelUpdate
    End Sub

    Public Shared Function Edit(ByRef UserInputClass As IUserInput) As Boolean
        Try
            Dim myForm As New WPFGuyLug(UserInputClass)
            ' The constructor blocks in ShowDialog, so Saved already holds its final value here.
            Return myForm.Saved
        Catch ex As Exception
            WPFError.ShowMessage(ex)
            Return False
        End Try
    End Function

    Private Sub ModelUpdate()
        '... Do something after any Input property has changed. Optimize the calls for a faster respose
        Try
            GuyLugModel.Entities2D(Eyeshot2D.VPDesign)
            ' Entities are rebuilt even before the viewport loads; zoom and redraw wait until it
            ' has.
            If Eyeshot2D.VPDesign Is Nothing OrElse Not Eyeshot2D?.VPDesign?.IsLoaded Then Return
            Eyeshot2D.VPDesign.ZoomFit()
            Eyeshot2D.VPDesign.Invalidate()
        Catch ex As Exception
            ' Drawing errors are only logged, so a bad value does not interrupt editing.
            ValretroLogAppend("WPFGuyLug Model Drawing Error Start:")
            ValretroLogAppend(ex.Message.ToString)
            ValretroLogAppend("WPFGuyLug Model Drawing Error End")
        End Try
    End Sub

    Private Sub WPFGuyLug_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' The viewport must exist before the first drawing.
        Eyeshot2D.VPDesign.CreateControl()
        ModelUpdate()
        Eyeshot2D.VPDesign.ZoomFit()
        Eyeshot2D.VPDesign.Invalidate()
    End Sub

    Private Sub BtnPrintForm_Click(sender As Object, e As RoutedEventArgs) Handles BtnPrintForm.Click
        PrintEyeshotForm(Window1, Eyeshot2D.VPDesign, PictureBox1, Eyeshot2D)
    End Sub

    Private Sub WPFGuyLug_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        RemoveHandler GuyLugModel.ModelUpdated, AddressOf ModelUpdate
    End Sub

End Class

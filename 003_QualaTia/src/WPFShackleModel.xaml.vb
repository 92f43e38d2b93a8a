' Modal dialog for choosing a shackle model from a fixed set of radio buttons and previewing its
' picture. LunchForm stores the incoming model, shows the window and returns whatever Model holds
' once the window closes. On load, GetModel checks the radio button whose caption matches that
' model, and Rb_Checked swaps the preview image for whichever button is checked. Save copies the
' checked caption into Model and into the Shackle object, while Cancel puts the incoming value
' back.
Imports System.Windows
Imports System.Windows.Media.Imaging

Public Class WPFShackleModel

    ''' <summary>
    ''' Keeps the value passed to LunchForm so Cancel can restore it after the user has changed the
    ''' selection.
    ''' </summary>
    Private OldModel As String
    ''' <summary>
    ''' Rebuilt by SetImage on each call, from a relative resource path into a full pack URI.
    ''' </summary>
    Private ImagePath As String
    ''' <summary>
    ''' Receives the chosen model on Save; nothing else in this class reads it.
    ''' </summary>
    Private Property Shackle As New ClsShackle
    Private Property Model As String


#Region "Form Loaded"
    Private Sub WPFShackleModel_Loaded(sender As Object, e As RoutedEventArgs)
        ' Model is already set by LunchForm before ShowDialog, so the incoming value is available
        ' here.
        GetModel(Model)

    End Sub
    ''' <summary>
    ''' ShowDialog blocks until the window closes, so the return value is the one left by Save, by
    ''' Cancel, or the unchanged input if the window is closed another way.
    ''' </summary>
    Public Function LunchForm(_ModelNumber As String) As String
        Model = _ModelNumber
        OldModel = _ModelNumber
        Me.ShowDialog()
        Return Model

    End Function
#End Region
#Region "RadioButton-Events"
    Private Sub Rb_Checked(sender As Object, e As RoutedEventArgs)
        ' New Uri needs an absolute address, which is why SetImage returns a pack URI rather than
        ' the bare resource path.
        ShackleImage.Source = New BitmapImage(New Uri(SetImage()))
    End Sub

    Private Sub GetModel(_ModelName As String)

        ' When Nothing is passed, no button is checked and no preview image is set.
        If _ModelName IsNot Nothing Then
            ' Both sides are upper-cased and trimmed, so an input of " g-213 " would match a
            ' caption "G-213". Only the first matching button in this chain is checked, and if
            ' none matches, nothing is checked.
            If RbGS_213.Content.ToUpper.Trim.ToString = Model.ToUpper.Trim.ToString Then
                RbGS_213.IsChecked = True
            ElseIf RbGS_215.Content.ToUpper.Trim.ToString = Model.ToUpper.Trim.ToString Then
                RbGS_215.IsChecked = True
            ElseIf RbGS_209.Content.ToUpper.Trim.ToString = Model.ToUpper.Trim.ToString Then
                RbGS_209.IsChecked = True
            ElseIf RbGS_210.Content.ToUpper.Trim.ToString = Model.ToUpper.Trim.ToString Then
                RbGS_210.IsChecked = True
            ElseIf RbG209A.Content.ToUpper.Trim.ToString = Model.ToUpper.Trim.ToString Then
                RbG209A.IsChecked = True
            ElseIf RbGS_2130.Content.ToUpper.Trim.ToString = Model.ToUpper.Trim.ToString Then
                RbGS_2130.IsChecked = True
            ElseIf RbGS_2150.Content.ToUpper.Trim.ToString = Model.ToUpper.Trim.ToString Then
                RbGS_2150.IsChecked = True
            ElseIf RbG_2130A.Content.ToUpper.Trim.ToString = Model.ToUpper.Trim.ToString Then
                RbG_2130A.IsChecked = True
            ElseIf RbGS_2140.Content.ToUpper.Trim.ToString = Model.ToUpper.Trim.ToString Then
                RbGS_2140.IsChecked = True
            ElseIf RbG_2140E.Content.ToUpper.Trim.ToString = Model.ToUpper.Trim.ToString Then
                RbG_2140E.IsChecked = True
            ElseIf RbGS_2160.Content.ToUpper.Trim.ToString = Model.ToUpper.Trim.ToString Then
                RbGS_2160.IsChecked = True
            End If

        End If

    End Sub

    ''' <summary>
    ''' Maps the checked button to its image under Resources/Shackle in the QualaTia assembly,
    ''' testing buttons in the same order as GetModel.
    ''' </summary>
    Private Function SetImage() As String
        Try
            If RbGS_213.IsChecked Then
                ImagePath = "/QualaTia;component/Resources/Shackle/G-213.png"

            ElseIf RbGS_215.IsChecked Then
                ImagePath = "/QualaTia;component/Resources/Shackle/G-215.png"

            ElseIf RbGS_209.IsChecked Then
                ImagePath = "/QualaTia;component/Resources/Shackle/G-209.png"

            ElseIf RbGS_210.IsChecked Then
                ImagePath = "/QualaTia;component/Resources/Shackle/G-210.png"

            ElseIf RbG209A.IsChecked Then
                ImagePath = "/QualaTia;component/Resources/Shackle/G-209A.png"

            ElseIf RbGS_2130.IsChecked Then
                ImagePath = "/QualaTia;component/Resources/Shackle/G-2130.png"

            ElseIf RbGS_2150.IsChecked Then
                ImagePath = "/QualaTia;component/Resources/Shackle/G-2150.png"

            ElseIf RbG_2130A.IsChecked Then
                ImagePath = "/QualaTia;component/Resources/Shackle/G-2130A.png"

            ElseIf RbGS_2140.IsChecked Then
                ImagePath = "/QualaTia;component/Resources/Shackle/G-2140.png"

            ElseIf RbG_2140E.IsChecked Then
                ImagePath = "/QualaTia;component/Resources/Shackle/G-2140E.png"

            ElseIf RbGS_2160.IsChecked Then
                ImagePath = "/QualaTia;component/Resources/Shackle/G-2160.png"
            End If
            ImagePath = "pack://application:,,," & ImagePath
            Return ImagePath
        Catch ex As Exception
            Throw

        End Try
    End Function

    ''' <summary>
    ''' Unlike GetModel, only trims the caption and keeps its case, so the returned model has the
    ''' button's own spelling. If no button is checked, Model keeps its current value.
    ''' </summary>
    Private Function SetModelNumber() As String
        Try


            If RbGS_213.IsChecked Then
                Model = RbGS_213.Content.Trim.ToString

            ElseIf RbGS_215.IsChecked Then
                Model = RbGS_215.Content.Trim.ToString()

            ElseIf RbGS_209.IsChecked Then
                Model = RbGS_209.Content.Trim.ToString()

            ElseIf RbGS_210.IsChecked Then
                Model = RbGS_210.Content.Trim.ToString()

            ElseIf RbG209A.IsChecked Then
                Model = RbG209A.Content.Trim.ToString()

            ElseIf RbGS_2130.IsChecked Then
                Model = RbGS_2130.Content.Trim.ToString()

            ElseIf RbGS_2150.IsChecked Then
                Model = RbGS_2150.Content.Trim.ToString()

            ElseIf RbG_2130A.IsChecked Then
                Model = RbG_2130A.Content.Trim.ToString()

            ElseIf RbGS_2140.IsChecked Then
                Model = RbGS_2140.Content.Trim.ToString()

            ElseIf RbG_2140E.IsChecked Then
                Model = RbG_2140E.Content.Trim.ToString

            ElseIf RbGS_2160.IsChecked Then
                Model = RbGS_2160.Content.Trim.ToString()

            End If
            Return Model
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region
#Region "BUTTON-CLICK"
    Private Sub BtnSave_Click(sender As Object, e As EventArgs) Handles BtnSave.Click
        ' Model must be set before Close, because LunchForm returns it as soon as ShowDialog ends.
        Model = SetModelNumber()

        Shackle.Shackle_Model = Model
        Me.Close()
    End Sub

    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles BtnCancel.Click
        ' Undoes any change to the selection so LunchForm hands back the original model.
        Model = OldModel
        Me.Close()


    End Sub


#End Region


End Class

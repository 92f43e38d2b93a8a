' Lets the user pick a ValretroStack (.stk) file for the selected lift in a modal dialog.
' LaunchForm fills the text box and shows the window. Afterwards it either commits the text box
' path to the lift, the saved source setting and the caller's ByRef argument, or restores the
' lift's earlier value. The private property reads and writes the selected lift directly, so
' browsing changes the lift while the dialog is open.
Imports System.Windows
Imports ZalsaDex
Imports Microsoft.Win32

Public Class WPFValretroStackFile

#Region "Fields / Properties"

    ''' <summary>
    ''' Set only by the OK button; LaunchForm reads it after ShowDialog returns to choose between
    ''' committing and restoring.
    ''' </summary>
    Dim Saved As Boolean = False

    Private Property ValretroStackFile As String
        Get
            Return MainMenuGlobal.LiftSys.SelectedLift.ValretroStackFile
        End Get
        Set(value As String)
            MainMenuGlobal.LiftSys.SelectedLift.ValretroStackFile = value
        End Set
    End Property

    Private Structure ValretroStackFileSettings
        Private Shared ReadOnly Category As String = "ValretroStack"
        Public Shared ReadOnly Source As New Setting(Category, "SourcePath", "")
    End Structure

#End Region

    Public Sub LaunchForm(ByRef _ValretroStackFile As String)
        ' Kept so a closed-without-OK dialog can put back the lift's value, since browsing writes
        ' to the lift at once.
        Dim originalLiftFile As String = ValretroStackFile
        ValretroStackFile = _ValretroStackFile
        ' If the file is missing, default to the saved ValretroStack source path
        If ValretroStackFile = "File Missing" Then
            ' A blank saved source path leaves "File Missing" in place, which validation then
            ' marks as invalid.
            If IsNotBlank(ValretroStackFileSettings.Source.Value) Then ValretroStackFile = ValretroStackFileSettings.Source.Value
        End If
        TxtValretroStack.Text = ValretroStackFile

        Me.ShowDialog()

        If Saved Then
            ValretroStackFile = TxtValretroStack.Text
            ValretroStackFileSettings.Source.Value = ValretroStackFile
            _ValretroStackFile = ValretroStackFile
        Else
            ValretroStackFile = originalLiftFile
        End If

    End Sub

    Private Sub BtnBrowse_Click(sender As Object, e As EventArgs) Handles BtnBrowse.Click
        Try
            Dim inputFile As New Microsoft.Win32.OpenFileDialog() With {
                .DefaultExt = "stk",
                .FileName = "*.stk",
                .Filter = "ValretroStack|*.stk"
            }
            ' For example, "C:\Data\a.stk" opens the dialog in "C:\Data"; a path without a
            ' backslash falls back to the master path setting.
            If ValretroStackFile?.Contains("\") Then
                inputFile.InitialDirectory = ValretroStackFile.Substring(0, ValretroStackFile.LastIndexOf("\"))
            Else
                inputFile.InitialDirectory = MasterPathSettings.PathSettings.SelectedPath
            End If
            inputFile.ShowDialog()
            ' A cancelled dialog leaves FileName at its "*.stk" seed, so nothing changes.
            If inputFile.FileName = "*.stk" Or inputFile.FileName = "" Or Not inputFile.CheckFileExists Then
                Exit Sub
            Else
                ValretroStackFile = inputFile.FileName
                TxtValretroStack.Text = ValretroStackFile
                TxtValretroStack.Select(0, TxtValretroStack.Text.Length)
                TxtValretroStack.Focus()
            End If
        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try
    End Sub

    Private Sub FrmValretroStack_Load(sender As Object, e As EventArgs) Handles Me.Loaded
        FileTextBoxValidation(TxtValretroStack)
    End Sub

    Private Sub TxtValretroStack_TextChanged(sender As Object, e As Controls.TextChangedEventArgs) Handles TxtValretroStack.TextChanged
        FileTextBoxValidation(TxtValretroStack)
    End Sub

    Private Sub FileTextBoxValidation(ByRef pathTextBox As Controls.TextBox)
        ' Runs on load and on every edit, so OK is enabled only while the text names an existing
        ' file.
        If IO.File.Exists(pathTextBox.Text) Then
            pathTextBox.Background = Media.Brushes.White
            pathTextBox.ToolTip = "Select the ValretroStack file to be imported and used to create a starting point for the QualaTia file. "
            ButtonOk.IsEnabled = True
        Else
            pathTextBox.Background = Media.Brushes.LightCoral
            pathTextBox.ToolTip = "File does not exist"
            ButtonOk.IsEnabled = False
        End If
    End Sub

    Private Sub ButtonOk_Click(sender As Object, e As RoutedEventArgs) Handles ButtonOk.Click
        Saved = True
        Me.Close()
    End Sub

End Class

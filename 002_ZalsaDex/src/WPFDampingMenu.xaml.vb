' A modal dialog edits a damping criteria object in place. The constructor builds the UI, shows
' the dialog and, unless Save was pressed, calls UpdateFrom with a clone taken beforehand; Edit
' returns that Saved flag.
Imports System.Windows.Controls
Public Class WPFDampingMenu

    Private ReadOnly Property UserInputDgDampFreq As UCUserInputDG
    Private Property Saved As Boolean = False
    Private Property Help As New ClsOutput_Collection

    Public Sub New(ByRef dampCriteria As ClsDamp_Criteria)
        InitializeComponent()

        ' Cloned before any UI is bound, so the pre-edit values survive for the rollback below.
        Dim backup As ClsDamp_Criteria = dampCriteria.Clone

        BuildUIUC(dampCriteria, GridDampCriteria, "Parameters", "Description", "Value", "Units", True, True, True, True)
        _UserInputDgDampFreq = BuildDG(dampCriteria.DampFreqCol, GridDampFreq, False, True)
        UserInputDgDampFreq.ButtonsShowMin()

        Me.Help.Add({dampCriteria.Help(0, Windows.HorizontalAlignment.Center), PublicConst.Blank, HelpBuilders.Help(dampCriteria.DampFreqCol, 0, Windows.HorizontalAlignment.Center)})

        Call SaveButtonHelper.SaveButtonBinding(Me.SaveButton, {dampCriteria, dampCriteria.DampFreqCol})

        ' ShowDialog blocks until the window closes, so the Saved check runs only afterwards.
        ShowDialog()
        If Not Saved Then dampCriteria.UpdateFrom(backup, True)

    End Sub


    Public Shared Function Edit(ByRef DampCriteria As ClsDamp_Criteria) As Boolean
        Dim wpfDamp As New WPFDampingMenu(DampCriteria)
        Return wpfDamp.Saved
    End Function

    Private Sub SaveButton_Click(ByVal sender As Object, ByVal e As Windows.RoutedEventArgs) Handles SaveButton.Click
        ' The constructor reads this after ShowDialog returns; closing any other way leaves it
        ' False.
        Saved = True
        Me.Close()
    End Sub

    Private Sub HelpButton_Click(ByVal sender As Object, ByVal e As Windows.RoutedEventArgs) Handles BtnHelp.Click
        WPFOutput.ViewHelp("Help", Help)
    End Sub

End Class

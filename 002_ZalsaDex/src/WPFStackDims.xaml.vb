' Runs a modal editor for a ClsRiserDims object. General parameters go in a UCUserInput panel, and
' three data grids hold the diameter, thickness and corrosion collections. Edit returns Saved,
' which is True only after SaveButton closes the form. Cancel calls Cancel on each of the three
' grids before closing. Help gathers the help text of the object and of each collection into one
' view.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports ZalsaDex.RiserDims

Public Class WPFStackDims

    Private ReadOnly Property UserInputDGDiameter As UCUserInputDG
    Private ReadOnly Property UserInputDGThickness As UCUserInputDG
    Private ReadOnly Property UserInputDGCorrosion As UCUserInputDG

    Private Property Saved As Boolean = False
    Private Property Help As New ClsOutput_Collection

    Sub New(ByRef riserDims As ClsRiserDims)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        Dim uiRiserDims As New UCUserInput(riserDims, "Parameters", "Description", "Value", "Units", True, True, True, True, 10)
        GridSettings.Children.Add(uiRiserDims)

        ' Diameter
        _UserInputDGDiameter = UIDG.BuildDG(riserDims.DiameterCol, GridDiameter, False, True)
        _UserInputDGThickness = UIDG.BuildDG(riserDims.ThicknessCol, GridThickness, False, True)
        _UserInputDGCorrosion = UIDG.BuildDG(riserDims.CorrosionCol, GridCorrosion, False, True)

        ' Help sections are separated by Blank entries and centered, in the same order as the
        ' grids.
        Me.Help.Add(riserDims.Help(0, HorizontalAlignment.Center), Blank, HelpBuilders.Help(riserDims.DiameterCol, 0, HorizontalAlignment.Center), Blank, HelpBuilders.Help(riserDims.ThicknessCol, 0, HorizontalAlignment.Center), Blank, HelpBuilders.Help(riserDims.CorrosionCol, 0, HorizontalAlignment.Center))
        ' Links SaveButton to the object and all three of its collections.
        SaveButtonHelper.SaveButtonBinding(SaveButton, {riserDims, riserDims.DiameterCol, riserDims.ThicknessCol, riserDims.CorrosionCol})

    End Sub

    Shared Function Edit(ByRef riserDims As ClsRiserDims) As Boolean
        Dim Frm As New WPFStackDims(riserDims)
        Frm.ShowDialog()
        Return Frm.Saved
    End Function

    Private Sub SaveButton_Click(sender As Object, e As RoutedEventArgs) Handles SaveButton.Click
        Saved = True
        Me.Close()
    End Sub

    Private Sub HelpButton_Click(sender As Object, e As RoutedEventArgs) Handles BtnHelp.Click
        WPFOutput.ViewHelp("Help", Help)
    End Sub

    ''' <summary>
    ''' Only the three grids get Cancel; the UCUserInput panel is closed with no Cancel call.
    ''' </summary>
    Private Sub CancelButton_Click(sender As Object, e As RoutedEventArgs) Handles BtnCancel.Click
        UserInputDGDiameter.Cancel()
        UserInputDGThickness.Cancel()
        UserInputDGCorrosion.Cancel()
        Me.Close()
    End Sub

End Class

' A modal dialog for editing design-code settings on a clone of the caller's input, so the
' caller's object changes only when the user saves. The constructor builds one parameter grid per
' code area and binds the save button to every sub-object. It then subscribes to the clone's
' change events so that swapping a code rebuilds its grid, and blocks in ShowDialog. After the
' window closes it copies the clone back only if Save was pressed, and Edit wraps all of this into
' one call that returns the saved flag.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Markup

Public Class WPFDesignCodes
    Inherits Window
    ''' <summary>
    ''' Working copy that every grid and button edits; the caller's object is left alone until save.
    ''' </summary>
    Private Property Codes As ClsCodes
    ''' <summary>
    ''' Set only by the Save button and read after ShowDialog returns.
    ''' </summary>
    Private Property Saved As Boolean = False
    Private ReadOnly newCmd As New RoutedCommand
    Public Sub New(ByRef InputClass As IUserInput)
        InitializeComponent()
        WPFHelpers.UpdateOwner(Me)
        'Set
        Codes = InputClass.Clone
        Codes.Validate
        ' The top-level grid is the only one built with False as the second flag; every sub-grid
        ' passes True.
        UIUC.BuildUIUC(Codes, GridUC, "Parameters", "Description", "Value", "Units", True, False, True, True)
        UIUC.BuildUIUC(Codes.CurrentStress, GridUCStress, "Parameters", "Description", "Value", "Units", True, True, True, True)
        UIUC.BuildUIUC(Codes.CurrentWind, GridUCWind, "Parameters", "Description", "Value", "Units", True, True, True, True)
        UIUC.BuildUIUC(Codes.CurrentSeismic, GridUCSeismic, "Parameters", "Description", "Value", "Units", True, True, True, True)
        UIUC.BuildUIUC(Codes.CurrentVortex, GridUCVortex, "Parameters", "Description", "Value", "Units", True, True, True, True)
        UIUC.BuildUIUC(Codes.CurrentFatigue, GridUCFatigue, "Parameters", "Description", "Value", "Units", True, True, True, True)
        UIUC.BuildUIUC(Codes.LiveLoad, GridUCLiveLoad, "Parameters", "Description", "Value", "Units", True, True, True, True)
        UIUC.BuildUIUC(Codes.Deflection, GridUCDeflection, "Parameters", "Description", "Value", "Units", True, True, True, True)
        Codes.Validate
        ' Binds the save button to the clone and to each current sub-object.
        UpdateSaveBinding
        ' Subscribed after the first build; each handler rebuilds one grid when its code object
        ' changes.
        AddHandler Codes.WindChanged, AddressOf UpdateWindGrid
        AddHandler Codes.StressChanged, AddressOf UpdateStressGrid
        AddHandler Codes.SeismicChanged, AddressOf UpdateSeismicGrid
        AddHandler Codes.VortexChanged, AddressOf UpdateVortexGrid
        AddHandler Codes.FatigueChanged, AddressOf UpdateFatigueGrid
        AddHandler Codes.ValidateChanged, AddressOf UpdateTabColor
        ' Blocks until the window closes, so the code below runs only after the user has finished.
        ShowDialog
        If Saved Then
            ' Copies the clone into the caller only when Save was pressed.
            InputClass.UpdateFrom(Codes, True)
        End If
    End Sub
    ''' <summary>
    ''' Unsubscribing stops later events on the clone from rebuilding grids on the closed window.
    ''' </summary>
    Private Sub Window_Closed(sender As Object, e As System.EventArgs) Handles Me.Closed
        RemoveHandler Codes.WindChanged, AddressOf UpdateWindGrid
        RemoveHandler Codes.StressChanged, AddressOf UpdateStressGrid
        RemoveHandler Codes.SeismicChanged, AddressOf UpdateSeismicGrid
        RemoveHandler Codes.VortexChanged, AddressOf UpdateVortexGrid
        RemoveHandler Codes.FatigueChanged, AddressOf UpdateFatigueGrid
        RemoveHandler Codes.ValidateChanged, AddressOf UpdateTabColor
    End Sub
    Shared Function Edit(ByRef InputClass As IUserInput) As Boolean
        ' The constructor shows the dialog, so Saved already holds the outcome when New returns.
        Return New WPFDesignCodes(InputClass).Saved
    End Function
    ''' <summary>
    ''' Colours only five tabs; the live load and deflection grids get no tab colour.
    ''' </summary>
    Private Sub UpdateTabColor(sender As Object, e As EventArgs)
        StressTab.TabColor(Codes.CurrentStress, False)
        WindTab.TabColor(Codes.CurrentWind, False)
        VortexTab.TabColor(Codes.CurrentVortex, False)
        FatigueTab.TabColor(Codes.CurrentFatigue, False)
        SeismicTab.TabColor(Codes.CurrentSeismic, False)
    End Sub
    ''' <summary>
    ''' Re-read on every rebuild because the Current properties may now return different instances
    ''' than the ones bound before.
    ''' </summary>
    Private Sub UpdateSaveBinding()
        SaveButtonHelper.SaveButtonBinding(SaveButton, {Codes, Codes.CurrentStress, Codes.CurrentWind, Codes.CurrentSeismic, Codes.CurrentVortex, Codes.CurrentFatigue, Codes.LiveLoad, Codes.Deflection})
    End Sub
    Private Sub UpdateWindGrid(sender As Object, e As EventArgs)
        ' Cleared first so the rebuilt controls do not stack on the old ones.
        GridUCWind.Children.Clear
        UIUC.BuildUIUC(Codes.CurrentWind, GridUCWind, "Parameters", "Description", "Value", "Units", True, True, True, True)
        UpdateSaveBinding
    End Sub
    Private Sub UpdateStressGrid(sender As Object, e As EventArgs)
        GridUCStress.Children.Clear
        UIUC.BuildUIUC(Codes.CurrentStress, GridUCStress, "Parameters", "Description", "Value", "Units", True, True, True, True)
        UpdateSaveBinding
    End Sub
    Private Sub UpdateVortexGrid(sender As Object, e As EventArgs)
        GridUCVortex.Children.Clear
        UIUC.BuildUIUC(Codes.CurrentVortex, GridUCVortex, "Parameters", "Description", "Value", "Units", True, True, True, True)
        UpdateSaveBinding
    End Sub
    Private Sub UpdateSeismicGrid(sender As Object, e As EventArgs)
        GridUCSeismic.Children.Clear
        UIUC.BuildUIUC(Codes.CurrentSeismic, GridUCSeismic, "Parameters", "Description", "Value", "Units", True, True, True, True)
        UpdateSaveBinding
    End Sub
    Private Sub UpdateFatigueGrid(sender As Object, e As EventArgs)
        GridUCFatigue.Children.Clear
        UIUC.BuildUIUC(Codes.CurrentFatigue, GridUCFatigue, "Parameters", "Description", "Value", "Units", True, True, True, True)
        UpdateSaveBinding
    End Sub
    ''' <summary>
    ''' The shortcut edits nothing; it only tells the user where custom codes are now set.
    ''' </summary>
    Private Sub HandleShortcut(sender As Object, e As ExecutedRoutedEventArgs)
        ValretroBox.Show("This method of accessing customized codes has been discontinued, to access codes now go to the 'Comprehensive Standards' dropdown box and select 'Custom'", "", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
    End Sub
    Private Sub BtnSave_Click(sender As Object, e As RoutedEventArgs) Handles SaveButton.Click
        Saved = True
        Close
    End Sub
    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles BtnCancel.Click
        Close
    End Sub
    Private Sub BtnShapeFac_Click(sender As Object, e As RoutedEventArgs) Handles BtnShapeFac.Click
        Try
            ' Edits the clone's shape factors in place, so they are also discarded on cancel; any
            ' failure is shown to the user rather than thrown.
            WPFUserInputAndDG.Edit(Codes.Shape_Factors, Codes.Shape_Factors.ShapeFactorCol, "Shape Factors", 500, 450, True, "Parameters", "Description", "Value", "Units", True, True, True, True)
        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try
    End Sub
    Private Sub BtnWindConversion_Click(sender As Object, e As RoutedEventArgs) Handles BtnWindConversion.Click
        Dim Form As New WPFWindConversion
        Form.ShowDialog
    End Sub
    Private Sub BtnHelp_Click(sender As Object, e As RoutedEventArgs) Handles BtnHelp.Click
        WPFOutput.ViewHelp(Title & "Design Codes", Codes.Help(0, HorizontalAlignment.Center))
    End Sub
    Private Sub TabControl_SelectionChanged(sender As Object, e As Controls.SelectionChangedEventArgs)
        ' Validates the clone again each time the selected tab changes.
        Codes.Validate
    End Sub
End Class

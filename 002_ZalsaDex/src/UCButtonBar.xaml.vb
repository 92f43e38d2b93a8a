' Provides Save, Cancel and Help buttons for whatever window hosts the control: the window is
' found on Loaded, Save and Cancel both close it, and only Save sets Saved for callers to read
' afterwards.
Imports System.Windows

Partial Public Class UCButtonBar
    Private Property ParentWindow As Window
    Public Property Saved As Boolean = False
    Public Property UserInput As IUserInput

    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs)
        ParentWindow = Window.GetWindow(Me)
        ' Help is visible only when UserInput is set and its help content has items; the click
        ' handler builds the same content again.
        HelpButton.Visibility = (Not UserInput Is Nothing AndAlso UserInput.Help(0, HorizontalAlignment.Center).HasItems()).ToVisibility()
    End Sub

    Private Sub HelpButton_Click(sender As Object, e As RoutedEventArgs) Handles HelpButton.Click
        WPFOutput.ViewHelp("Help", UserInput.Help(0, HorizontalAlignment.Center))
    End Sub

    Private Sub SaveButton_Click(sender As Object, e As RoutedEventArgs) Handles SaveButton.Click
        Saved = True
        ' ParentWindow stays Nothing if the control sits outside any window or is clicked before
        ' Loaded, so closing is skipped.
        If Not ParentWindow Is Nothing Then ParentWindow.Close()
    End Sub

    Private Sub CancelButton_Click(sender As Object, e As RoutedEventArgs) Handles CancelButton.Click
        If Not ParentWindow Is Nothing Then ParentWindow.Close()
    End Sub

End Class

' A panel whose two buttons only raise events. Running an analysis, or leaving to design a lug, is
' left to the code that handles AnalyzeLiftMethod and LugMethod.
Imports System.Windows.Controls
Imports System.Windows

Partial Public Class UCEyeshotLiftPanelAnalysis
    Inherits UserControl

    Public Event AnalyzeLiftMethod As EventHandler
    Public Event LugMethod As EventHandler
    Private Sub ButtonAnalysis_Click(sender As Object, e As RoutedEventArgs) Handles ButtonAnalysis.Click
        RaiseEvent AnalyzeLiftMethod(Me, EventArgs.Empty)
    End Sub

    Private Sub BtnExitAndDesignLug_Click(sender As Object, e As RoutedEventArgs) Handles BtnExitAndDesignLug.Click
        RaiseEvent LugMethod(Me, EventArgs.Empty)
    End Sub
End Class

Imports System.Windows

Partial Public Class UCEyeshotStackPanelAnalysis

    ''' <summary>
    ''' InitializeComponent must run first, because it creates ButtonPerformAnalysis from the XAML
    ''' before the tooltip is set.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ButtonPerformAnalysis.ToolTip = "Perform an analysis of the model that is currently entered into the application."
    End Sub


    ''' <summary>
    ''' Raised with this control as sender and empty arguments on each button click; the analysis
    ''' itself is done by subscribers.
    ''' </summary>
    Public Event AnalysisMethod As EventHandler

    Private Sub ButtonPerformAnalysis_Click(sender As Object, e As RoutedEventArgs) Handles ButtonPerformAnalysis.Click
        ' If nothing subscribes to AnalysisMethod, the click has no effect.
        RaiseEvent AnalysisMethod(Me, EventArgs.Empty)
    End Sub

End Class

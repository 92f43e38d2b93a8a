' Building input panel bound to ASCE.Standard.Building. When the roof type selection changes, and
' once on load, it shows the current roof type's own input control in UCGrid, except during batch
' runs.
Imports System.Windows
Imports System.Windows.Controls
Imports ZalsaDex

Public Class UCBuildings
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        DataContext = ASCE.Standard.Building
        BuildingTypesComboBox.ToolTip = Ref.Ch26.GCpiToolTip.ToString
    End Sub

    Private Sub BuildingOrRoofChanged(sender As Object, e As SelectionChangedEventArgs) Handles RoofTypesComboBox.SelectionChanged
        If BatchTools.IsBatchProcess Then Exit Sub
        UCGrid.Show(ASCE.Standard.Building.CurrentRoofType.UC)

    End Sub

    Private Sub UCBuildings_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' The handler never reads its event arguments, so passing Nothing is enough to show the
        ' initial roof control.
        BuildingOrRoofChanged(sender, Nothing)
    End Sub
End Class

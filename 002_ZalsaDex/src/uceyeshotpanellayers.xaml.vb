' Code-behind for a layers panel bound to the Eyeshot design viewport, where each layer's
' visibility and color can be changed. Setting Eyeshot3d or loading the control rebinds the
' DataContext to the viewport. Clicks on a name or a color box go through ColorChange, and
' checkbox changes copy visibility into LayersChecked.
Imports devDept.Eyeshot
Imports System.Drawing.Drawing2D
Imports System.ComponentModel.Design
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ToolBar

Imports System.Windows
Imports System.Windows.Controls.VirtualizingStackPanel
Imports System.Windows.Controls.Primitives
Imports System.Windows.Controls

Public Class UCEyeshotPanelLayers
    ''' <summary>
    ''' Set by WPFUserInputEyeshot.xaml; the panel has no floating button, so the value is only kept.
    ''' </summary>
    Public Property ButtonFloating_Visibility As Visibility
    Private _Eyeshot3D As UCEyeshot3D
    Public Property Eyeshot3d As UCEyeshot3D

        Get
            Return _Eyeshot3D
        End Get

        Set(value As UCEyeshot3D)
            ' Rebinding here means a panel created before the viewport was assigned still picks it
            ' up.
            _Eyeshot3D = value
            UpdateBindings()
        End Set
    End Property
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
       
        ' The backing field is still Nothing during construction, so DataContext stays empty until
        ' Eyeshot3d is set or the control loads.
        DataContext = Eyeshot3d?.VPDesign
        TitleText.ToolTip = "Entities are assigned to layers so they are grouped together with other like components.  You can use the layers by making a layer either visible (Checked) or invisible (Unchecked).  The color assigned to the layer can also be changed by clicking the color box next to the layer name."
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs)
        UpdateBindings()
    End Sub
    Public Sub UpdateBindings()
        ' Clearing first makes WPF treat the next assignment as a change even when VPDesign is the
        ' same object, so every binding re-reads the layers.
        DataContext = Nothing
        DataContext = Eyeshot3d?.VPDesign
    End Sub

    ''' <summary>
    ''' The layer name must exist in VPDesign.Layers. Cancelling the dialog changes nothing. On OK
    ''' the layer is also made visible, and its color is stored by name as a WPF color in
    ''' LayerColors before the grid commits and refreshes.
    ''' </summary>
    Private Sub ColorChange(layerName As String)
        Dim cd As System.Windows.Forms.ColorDialog = New System.Windows.Forms.ColorDialog()
        If cd.ShowDialog() = Forms.DialogResult.OK Then
            Eyeshot3d.VPDesign.Layers(layerName).Color = cd.Color
            Eyeshot3d.VPDesign.Layers(layerName).Visible = True
            Eyeshot3d?.VPDesign?.Invalidate()
            ZalsaDex.Eyeshot3D.LayerColors(layerName) = ToMediaColor(cd.Color)
            ColorsDataGrid.CommitEdit()
            ColorsDataGrid.Items.Refresh()

        End If

    End Sub
    Private Sub Name_PreviewMouseLeftButtonDown(sender As Object, e As RoutedEventArgs)
        Dim LayerName As String = CType(sender, TextBlock).Text
        Call ColorChange(LayerName)
    End Sub

    Private Sub ColorBox_PreviewMouseLeftButtonDown2(sender As Object, e As RoutedEventArgs)
        ' The color box carries its layer name in Tag.
        Dim LayerName = CType(sender, Border).Tag
        Call ColorChange(LayerName)
    End Sub

    Private Sub CheckBoxChanged(sender As Object, e As RoutedEventArgs)
        ' After the redraw, each layer's current Visible flag is copied into LayersChecked, keyed
        ' by layer name.
        Eyeshot3d?.VPDesign?.Invalidate()
        For Each layer In Eyeshot3d?.VPDesign?.Layers
            LayersChecked(layer.Name) = layer.Visible
        Next
    End Sub
End Class

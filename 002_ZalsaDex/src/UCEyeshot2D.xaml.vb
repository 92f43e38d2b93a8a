' Hosts an Eyeshot Design viewport next to two optional diagram images, with radio buttons
' choosing which of the three is shown. Assigning either image source runs UpdateMenus, which
' hides buttons for missing images and falls back to the 3D view when the selected image is
' absent. PrintForm stores a title and opens a print preview whose page holds the title and ISO,
' front and top views of the same viewport.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Media
Imports devDept.Eyeshot
Imports MigraDoc.Rendering

<Serializable>
Public Class UCEyeshot2D

    ''' <summary>
    ''' Excluded from serialization of this Serializable control, so a deserialized copy has no
    ''' viewport until one is assigned.
    ''' </summary>
    <NonSerialized>
    Private _vpDesign As devDept.Eyeshot.Control.Design
    Public Property VPDesign() As devDept.Eyeshot.Control.Design
        Set(ByVal value As devDept.Eyeshot.Control.Design)
            _vpDesign = value
        End Set
        Get
            Return _vpDesign
        End Get
    End Property

    Public Property ImgKeyDiagramSource As ImageSource
        Get
            Return ImgKeyDiagram2.Source
        End Get
        Set(ByVal value As ImageSource)
            ImgKeyDiagram2.Source = value
            UpdateMenus()
        End Set
    End Property
    Public Property ImgCCDiagramSource As ImageSource
        Get
            Return ImgCCDiagram2.Source
        End Get
        Set(ByVal value As ImageSource)
            ImgCCDiagram2.Source = value
            UpdateMenus()
        End Set
    End Property

    ''' <summary>
    ''' Checking Rd3DGraphics here raises its Checked event, which re-enters this method through the
    ''' handler below before the panel visibilities are set.
    ''' </summary>
    Private Sub UpdateMenus()
        ButtonMenu.Visibility = (ImgKeyDiagramSource IsNot Nothing OrElse ImgCCDiagramSource IsNot Nothing).ToVisibility
        RdKeyDiagram.Visibility = (ImgKeyDiagramSource IsNot Nothing).ToVisibility
        RdCCDiagram.Visibility = (ImgCCDiagramSource IsNot Nothing).ToVisibility

        If ImgKeyDiagramSource Is Nothing AndAlso RdKeyDiagram.IsChecked Then
            Rd3DGraphics.IsChecked = True
        End If
        If ImgCCDiagramSource Is Nothing AndAlso RdCCDiagram.IsChecked Then
            Rd3DGraphics.IsChecked = True
        End If
        ' Covers the case where neither image exists and nothing is checked, such as the first
        ' call from the constructor.
        If ImgKeyDiagramSource Is Nothing AndAlso ImgCCDiagramSource Is Nothing AndAlso Not Rd3DGraphics.IsChecked Then
            Rd3DGraphics.IsChecked = True
        End If

        StkCCDiagram.Visibility = RdCCDiagram.IsChecked.ToVisibility
        StkKeyDiagram.Visibility = RdKeyDiagram.IsChecked.ToVisibility
        VPDesign2.Visibility = Rd3DGraphics.IsChecked.ToVisibility

    End Sub

    Private Sub RdKeyDiagram_Checked(sender As Object, e As RoutedEventArgs) Handles RdKeyDiagram.Checked, RdCCDiagram.Checked, Rd3DGraphics.Checked
        UpdateMenus()
    End Sub

    ''' <summary>
    ''' Undoes the hiding done in the constructor; VPDesign must already be assigned.
    ''' </summary>
    Public Sub ShowOriginAndCoordinates()
        With VPDesign

            .ActiveViewport.CoordinateSystemIcon.Visible = True
            .ActiveViewport.OriginSymbol.Visible = True

        End With

    End Sub
    Public Property Title As String
    Public Sub PrintForm(_Title As String)
        Title = _Title
        PrintPreview.OpenFixedDelegate(AddressOf Print3PanelEyeshotForm, Window.GetWindow(Me))
    End Sub
    Function Print3PanelEyeshotForm() As FixedDocument
        Dim page As FixedPage = PrintPreview.GetFixedPage()
        Dim pw = PrintPreview.SelectedPaperSize.PrintableSize.Width
        Dim ph = PrintPreview.SelectedPaperSize.PrintableSize.Height
        ' Each of the three view boxes gets a third of the printable height after reserving 50
        ' units, e.g. a height of 1000 gives 316.67 each.
        Dim w = pw, h = (ph - 50) / 3
        ' The variable left carries the vertical offset, starting from the top margin, and grows
        ' as each element is placed below the previous one.
        Dim top = PaperSize.LeftMargin, left = PaperSize.TopMargin

        If Not IsBlank(Title) Then
            Dim txtBlk As UIElement = PrintPreview.GetTextBlock(Title, top, left, pw, 20, HorizontalAlignment.Center,
                                                               Brushes.Blue)
            page.Children.Add(txtBlk)
            Dim size = PrintPreview.MeasureUI(txtBlk)
            left += size.Height + 10
            ' With a 20-unit title on a 1000-high page, each box shrinks to (1000-20-50)/3 = 310.
            h = (ph - size.Height - 50) / 3
        End If

        ' Printing works on a clone of the first viewport, and the original is put back afterwards
        ' so the on-screen view keeps its camera and settings.
        Dim v = VPDesign.Viewports(0)
        VPDesign.Viewports(0) = VPDesign.Viewports(0).Clone
        VPDesign.Viewports(0).DisplayMode = v.DisplayMode
        Print.AddEyeShotBox(page, VPDesign, w, h, top, left, "ISO View", viewType.Isometric)
        left += h + 20
        Print.AddEyeShotBox(page, VPDesign, w, h, top, left, "Front View", viewType.Front)
        left += h + 20
        Print.AddEyeShotBox(page, VPDesign, w, h, top, left, "Top View", viewType.Top)
        VPDesign.Viewports(0) = v
        VPDesign.Refresh()

        Return PrintPreview.BuildFixedDocument({page})
    End Function


    Public Sub New()

        ' Cet appel est requis par la désignation du concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        UpdateMenus()

        ' Starts in an orthographic top view with hidden lines, with the origin symbol and
        ' coordinate icon hidden.
        VPDesign = VPDesign2
        With VPDesign
            .SetView(viewType.Top)
            .ActiveViewport.Camera.ProjectionMode = projectionType.Orthographic

            .ActiveViewport.DisplayMode = displayType.HiddenLines
            .ActiveViewport.Camera.ProjectionMode = projectionType.Orthographic
            .ActiveViewport.CoordinateSystemIcon.Visible = False
            .ActiveViewport.OriginSymbol.Visible = False

        End With

    End Sub
End Class

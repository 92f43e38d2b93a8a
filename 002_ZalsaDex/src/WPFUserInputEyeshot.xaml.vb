' Opens a modal window where a user-input object can be edited next to a 3D view, working on a
' clone so that the caller's object changes only when the user saves. The constructor builds the
' input grid and button bar around the clone, links the view's refresh to the clone's ModelUpdated
' event, then blocks in ShowDialog. Loaded connects the view's delegates and panels, and Closed
' removes the handler. Edit is the shared entry point and reads the shared Saved flag that the
' constructor sets after the dialog ends.
Imports System.Windows
Imports System.Windows.Data
Imports ZalsaDex.Utils
Imports MigraDoc.DocumentObjectModel
Imports Ookii.Dialogs.Wpf
Imports System.Windows.Media.Effects

Public Class WPFUserInputEyeshot

    Private Property UserInput As IUserInput
    Private Property UserInputClone As IUserInput

    Private ReadOnly Property ButtonBar As UCButtonBar

    ''' <summary>
    ''' This is Shared, so it holds the outcome of whichever window closed last rather than one
    ''' value per window.
    ''' </summary>
    Public Shared Property Saved As Boolean

    Public Sub New(ByRef _userInput As IUserInput, windowTitle As String, fontMultiplier As Double, minWidth As Double, minHeight As Double,
                   Optional ByVal DescCol0 As String = "Parameters", Optional ByVal DescCol1 As String = "Description",
                   Optional ByVal DescCol2 As String = "Value", Optional ByVal DescCol3 As String = "Units",
                   Optional ByVal VisibleCol0 As Boolean = True, Optional ByVal VisibleCol1 As Boolean = True,
                   Optional ByVal VisibleCol2 As Boolean = True, Optional ByVal VisibleCol3 As Boolean = True,
                   Optional ByVal ShowUC As Boolean = True)

        ' This call is required by the designer.
        InitializeComponent()

        ' The grid, button bar and view all get the clone, so closing without saving leaves the
        ' caller's object as it was.
        UserInputClone = _userInput.Clone

        DataContext = UserInputClone

        'add UC
        Dim userInputUC As New UCUserInput(UserInputClone, DescCol0, DescCol1, DescCol2, DescCol3, VisibleCol0, VisibleCol1, VisibleCol2, VisibleCol3)
        GridUC.Children.Add(userInputUC)

        'add buttonBar
        _ButtonBar = New UCButtonBar With {
            .UserInput = UserInputClone
        }
        ButtonBarGrid.Children.Add(ButtonBar)

        'Add any initialization after the InitializeComponent() call.
        Title = windowTitle
        Height = minHeight
        Width = minWidth
        Eyeshot3D.FontMultiplier = fontMultiplier

        'subscribe to events
        AddHandler CType(UserInputClone, WPFNotificationsBase).ModelUpdated, AddressOf Eyeshot3D.Graphics_Refresh

        BindImgKeyDiagramsource()

        If ShowUC = False Then
            GridUC.Visibility = Visibility.Hidden
            ' Hidden alone still keeps the layout space, so column 1 is also set to zero width to
            ' give that space to the other columns.
            MainGrid.ColumnDefinitions(1).Width = New GridLength(0)
        End If

        ' ShowDialog blocks until the window closes, so Loaded, ContentRendered and Closed have
        ' all run before the next line executes.
        Me.ShowDialog()

        Saved = ButtonBar.Saved

        If Saved Then
            ' Validation is off only while UpdateFrom copies the clone's values and is switched
            ' back on right after.
            _userInput.DisableValidation = True
            _userInput.UpdateFrom(UserInputClone)
            _userInput.DisableValidation = False
        End If

    End Sub

    ''' <summary>
    ''' Removes the ModelUpdated handler added in the constructor, so the clone no longer refreshes
    ''' this view after the window closes.
    ''' </summary>
    Private Sub Window_Closed(sender As Object, e As EventArgs) Handles Me.Closed

        'unsubscribe to events
        RemoveHandler CType(UserInputClone, WPFNotificationsBase).ModelUpdated, AddressOf Eyeshot3D.Graphics_Refresh

    End Sub

    Private Sub BindImgKeyDiagramsource()

        ' The bindings are only added when the input also implements IKeyDiagram; otherwise the
        ' tab and image keep the state set in the XAML.
        If TypeOf UserInputClone Is IKeyDiagram Then

            Dim _ImgKeyDiagramVisible As New Binding("ImgKeyDiagramVisible") With {.Source = UserInputClone}
            ' One binding drives both the tab and the image, so they always show and hide
            ' together.
            KeyDiagramTab.SetBinding(VisibilityProperty, _ImgKeyDiagramVisible)
            ImgKeyDiagram.SetBinding(VisibilityProperty, _ImgKeyDiagramVisible)

            Dim _ImgKeyDiagramBinding As New Binding("ImgKeyDiagramSource") With {.Source = UserInputClone}
            ImgKeyDiagram.SetBinding(Controls.Image.SourceProperty, _ImgKeyDiagramBinding)

        End If

    End Sub

    ''' <summary>
    ''' Returns True only if the user saved, in which case the original object has already been
    ''' updated; any exception is shown to the user and gives False.
    ''' </summary>
    Public Shared Function Edit(
        ByRef userInputClass As IUserInput,
        windowTitle As String,
         Optional fontMultiplier As Double = 0.35,
        Optional minWidth As Double = 1500,
        Optional minHeight As Double = 950,
        Optional ByVal DescCol0 As String = "Parameters",
        Optional ByVal DescCol1 As String = "Description",
        Optional ByVal DescCol2 As String = "Value",
        Optional ByVal DescCol3 As String = "Units",
        Optional ByVal VisibleCol0 As Boolean = True,
        Optional ByVal VisibleCol1 As Boolean = True,
        Optional ByVal VisibleCol2 As Boolean = True,
        Optional ByVal VisibleCol3 As Boolean = True,
        Optional ByVal ShowUC As Boolean = True
        ) As Boolean

        Try

            ' The constructor runs the whole dialog and the copy-back, so Saved is final when it
            ' returns.
            Dim wpf = New WPFUserInputEyeshot(userInputClass, windowTitle, fontMultiplier, minWidth, minHeight, DescCol0, DescCol1, DescCol2, DescCol3, VisibleCol0, VisibleCol1, VisibleCol2, VisibleCol3, ShowUC)

            Return Saved

        Catch ex As Exception
            WPFError.ShowMessage(ex)
            Return False
        End Try

    End Function

    Private Sub WPFUserInputEyeshot_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        'link eyeshot events to ValretroStack
        Eyeshot3D.EyeShotColorDefault = AddressOf AppValretroStack.EyeShotColorDefault
        EyeshotPanelLayers.Eyeshot3d = Eyeshot3D
        EyeshotPanelSettings.Eyeshot3d = Eyeshot3D
        EyeshotPanelSettings.EyeshotPanelLayers = EyeshotPanelLayers
        EyeshotToolBar.Eyeshot3d = Eyeshot3D

        'link eyeshot events to UserInput
        Eyeshot3D.ModelBuild = AddressOf CType(UserInputClone, IModelBuild).ModelBuild
        ' The view rebuilds its geometry through the clone's ModelBuild, so edits in the grid
        ' appear in 3D before anything is saved.
        Eyeshot3D.UpdateLayerCollection = AddressOf EyeshotPanelLayers.UpdateBindings
        Eyeshot3D.ShowModelUpdates = True

        ' This first refresh comes after all delegates are set, so the opening draw already uses
        ' the clone's model and layers.
        Eyeshot3D.Graphics_Refresh()

    End Sub

    Private Sub BtnPrint_Click(sender As Object, e As RoutedEventArgs) Handles btnPrint.Click

        Eyeshot3D.PrintForm(Title)

    End Sub

    Private Sub ImgKeyDiagram_IsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles ImgKeyDiagram.IsVisibleChanged
        ' When the key diagram is collapsed, the first tab is selected so that a hidden tab is not
        ' left active.
        If ImgKeyDiagram.Visibility = Visibility.Collapsed Then TabControl.SelectedIndex = 0
    End Sub

    Private Sub WPFUserInputEyeshot_ContentRendered(sender As Object, e As EventArgs) Handles Me.ContentRendered
        ' The zoom waits until the content has rendered, so that it fits the viewport's final
        ' on-screen size.
        Eyeshot3D.VPDesign.ZoomFit()
    End Sub

    Private Sub WPFUserInputEyeshot_Closed(sender As Object, e As EventArgs) Handles Me.Closed

    End Sub



End Class

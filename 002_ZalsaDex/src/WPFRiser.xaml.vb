' Shows a modal window for editing an input object next to a 3D view of the model it builds, and
' hands back a pre-edit snapshot when the edit is not saved. Edit constructs the window. The
' constructor clones the input, builds the parameter grid and button bar, and ties model updates
' to a graphics refresh. It then blocks in ShowDialog until the window closes and reads the save
' flag. The Loaded handler links the 3D view, layer panel, settings panel and toolbar to each
' other and to the input's model builder. The Closed handlers detach those handlers again.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.Windows.Input

Public Class WPFRiser
    Private ReadOnly Property UCUserInputs As UCUserInput
    Private Property UserInput As IUserInput
    ''' <summary>
    ''' Snapshot of the input taken before editing. It is returned through the ByRef parameter when
    ''' the user does not save.
    ''' </summary>
    Private Property UserInputClone As IUserInput
    Private ReadOnly Property ButtonBar As UCButtonBar
    ''' <summary>
    ''' Shared so that Edit can read the outcome after the constructor returns. A single value
    ''' serves all windows and is overwritten each time a window closes.
    ''' </summary>
    Public Shared Property Saved As Boolean
    Public Sub New(ByRef _userInput As IUserInput,
                   windowTitle As String,
                   minWidth As Double,
                   minHeight As Double,
                   Optional DescCol0 As String = "Parameters",
                   Optional DescCol1 As String = "Description",
                   Optional DescCol2 As String = "Value",
                   Optional DescCol3 As String = "Units",
                   Optional VisibleCol0 As Boolean = True,
                   Optional VisibleCol1 As Boolean = True,
                   Optional VisibleCol2 As Boolean = True,
                   Optional VisibleCol3 As Boolean = True)

        MyBase.New()

        'This call is required by the designer.
        InitializeComponent()

        ' Taken before the input is handed to the grid and button bar, so it reflects the state
        ' before any edit.
        UserInputClone = _userInput.Clone()

        'leave binding statement here for Add-On design time display
        Me.DataContext = _userInput

        'Add any initialization after the InitializeComponent() call.
        UserInput = _userInput

        _UCUserInputs = New UCUserInput(_userInput, DescCol0, DescCol1, DescCol2, DescCol3,
                             VisibleCol0, VisibleCol1, VisibleCol2, VisibleCol3, 10)
        _ButtonBar = New UCButtonBar With {
            .UserInput = _userInput
        }
        Grid.SetRow(UCUserInputs, 0)
        Grid.SetColumn(UCUserInputs, 0)
        GridUC.Children.Add(UCUserInputs)

        ButtonBar.UserInput = _userInput
        ButtonBarGrid.Children.Add(ButtonBar)

        Title = windowTitle
        Me.MinHeight = minHeight
        Me.MinWidth = minWidth
        Me.Height = minHeight
        Me.Width = minWidth

        ' The cast assumes the input derives from WPFNotificationsBase. Each ModelUpdated redraws
        ' the 3D view until the Closed handlers remove this handler.
        AddHandler CType(_userInput, WPFNotificationsBase).ModelUpdated, AddressOf Eyeshot3D.Graphics_Refresh

        BindImgKeyDiagramsource()

        'this statement makes the window modal
        ShowDialog()

        ' ShowDialog has returned by this point, so the button bar already holds the save result.
        ' If the user did not save, the ByRef parameter, and through Edit the caller's variable,
        ' is replaced by the clone.
        Saved = ButtonBar.Saved
        If Not Saved Then _userInput = UserInputClone

    End Sub

    ''' <summary>
    ''' Only inputs implementing IKeyDiagram get these bindings. ImgKeyDiagramVisible drives the
    ''' visibility of both the tab and the image, and ImgKeyDiagramSource supplies the picture.
    ''' </summary>
    Private Sub BindImgKeyDiagramsource()
        If TypeOf UserInput Is IKeyDiagram Then
            Dim myBinding As New Binding("ImgKeyDiagramVisible") With {
                    .Source = UserInput
                }
            KeyDiagramTab.SetBinding(UIElement.VisibilityProperty, myBinding)
            Dim myBinding2 As New Binding("ImgKeyDiagramSource") With {
                    .Source = UserInput
                }
            ImgKeyDiagram.SetBinding(Image.SourceProperty, myBinding2)
            ImgKeyDiagram.SetBinding(UIElement.VisibilityProperty, myBinding)
        End If
    End Sub

    ''' <summary>
    ''' Runs once the dialog is shown. One Eyeshot3D instance is shared by the layer panel, settings
    ''' panel and toolbar, and the settings panel's value changes are routed to the handlers below.
    ''' The build, layer and slider delegates are set before the first Graphics_Refresh so that this
    ''' first draw can use them. The cast assumes the input implements IModelBuild.
    ''' </summary>
    Private Sub WPFUserInputEyeshot_Loaded(sender As Object, e As RoutedEventArgs) Handles MyBase.Loaded

        Eyeshot3D.EyeShotColorDefault = New UCEyeshot3D.DelegateEyeShotColorDefault(AddressOf AppValretroStack.EyeShotColorDefault)

        EyeshotPanelLayers.Eyeshot3D = Eyeshot3D
        EyeshotStackPanelSettings.Eyeshot3D = Eyeshot3D
        EyeshotStackPanelSettings.EyeshotPanelLayers = EyeshotPanelLayers
        EyeshotToolBar.Eyeshot3D = Eyeshot3D

        AddHandler EyeshotStackPanelSettings.ElevValueChangedMethod, AddressOf ElevValueChanged
        AddHandler EyeshotStackPanelSettings.ThkValueChangedMethod, AddressOf ThkValueChanged
        AddHandler EyeshotStackPanelSettings.MatValueChangedMethod, AddressOf MatValueChanged
        AddHandler EyeshotStackPanelSettings.DiaValueChangedMethod, AddressOf DiaValueChanged

        Eyeshot3D.ModelBuild = New UCEyeshot3D.DelegatePanelModel(AddressOf CType(UserInput, IModelBuild).ModelBuild)
        Eyeshot3D.UpdateLayerCollection = New UCEyeshot3D.DelegateUpdateLayerCollection(AddressOf EyeshotPanelLayers.UpdateBindings)
        Eyeshot3D.UpdateSliders = New UCEyeshot3D.DelegateUpdateSliders(AddressOf EyeshotStackPanelSettings.UpdateSliders)
        Eyeshot3D.ShowModelUpdates = True
        Eyeshot3D.Graphics_Refresh()

    End Sub

    ''' <summary>
    ''' Detaches the handlers added in Loaded and in the constructor, so the settings panel and the
    ''' input stop calling into this closed window.
    ''' </summary>
    Private Sub Window_Closed(sender As Object, e As EventArgs) Handles MyBase.Closed
        RemoveHandler EyeshotStackPanelSettings.ElevValueChangedMethod, AddressOf ElevValueChanged
        RemoveHandler EyeshotStackPanelSettings.ThkValueChangedMethod, AddressOf ThkValueChanged
        RemoveHandler EyeshotStackPanelSettings.MatValueChangedMethod, AddressOf MatValueChanged
        RemoveHandler EyeshotStackPanelSettings.DiaValueChangedMethod, AddressOf DiaValueChanged

        RemoveHandler CType(_UserInput, WPFNotificationsBase).ModelUpdated, AddressOf Eyeshot3D.Graphics_Refresh

    End Sub

    ''' <summary>
    ''' Entry point for callers. It returns the Saved flag once the dialog has closed, and the
    ''' default size is 1500 by 950.
    ''' </summary>
    Public Overloads Shared Function Edit(ByRef userInputClass As IUserInput,
                                          windowTitle As String,
                                          Optional minWidth As Double = 1500,
                                          Optional minHeight As Double = 950,
                                          Optional DescCol0 As String = "Parameters",
                        Optional DescCol1 As String = "Description",
                        Optional DescCol2 As String = "Value",
                        Optional DescCol3 As String = "Units",
                        Optional VisibleCol0 As Boolean = True,
                        Optional VisibleCol1 As Boolean = True,
                        Optional VisibleCol2 As Boolean = True,
                        Optional VisibleCol3 As Boolean = True) As Boolean

        Try

            Dim _UserInputEyeshot As New WPFRiser(userInputClass, windowTitle, minWidth, minHeight, DescCol0, DescCol1, DescCol2, DescCol3,
                                         VisibleCol0, VisibleCol1, VisibleCol2, VisibleCol3)

            'IMPORTANT, If we get here then return Saved.
            Return Saved
        Catch ex As Exception
            ' Any exception during construction or display is shown to the user and reported as
            ' True, so callers proceed as if the edit had been saved.
            WPFError.ShowMessage(ex)
            Return True ' Implies continue
        End Try

    End Function

    Private Sub BtnPrint_Click(sender As Object, e As RoutedEventArgs) Handles btnPrint.Click
        Eyeshot3D.PrintForm(Me.Title)
    End Sub

#Region "KEY DIAGRAM"
    ''' <summary>
    ''' When the key diagram is collapsed, the first tab is selected so the hidden tab is not left
    ''' active.
    ''' </summary>
    Private Sub ImgKeyDiagram_IsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles ImgKeyDiagram.IsVisibleChanged
        If ImgKeyDiagram.Visibility = Visibility.Collapsed Then
            TabControl.SelectedIndex = 0
        End If
    End Sub
#End Region

    Private Sub WPFUserInputEyeshot_Closed(sender As Object, e As EventArgs) Handles MyBase.Closed
        RemoveHandler CType(_UserInput, WPFNotificationsBase).ModelUpdated, AddressOf Eyeshot3D.Graphics_Refresh
    End Sub

    ''' <summary>
    ''' Each settings-panel change calls the matching StackSys routine for elevations, thickness,
    ''' material or dimensions.
    ''' </summary>
    Private Sub ElevValueChanged(sender As Object, e As EventArgs)
        StackSys.Entities_Elevations()
    End Sub
    Private Sub ThkValueChanged(sender As Object, e As EventArgs)
        StackSys.Entities_Thickness()
    End Sub
    Private Sub MatValueChanged(sender As Object, e As EventArgs)
        StackSys.Entities_Material()
    End Sub
    Private Sub DiaValueChanged(sender As Object, e As EventArgs)
        StackSys.Entities_Dimensions()
    End Sub

End Class

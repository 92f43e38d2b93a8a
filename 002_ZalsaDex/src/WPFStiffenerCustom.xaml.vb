' Modal editor for a custom stiffener collection. It hosts a UCUserInputDG table bound to the
' collection and redraws the collection's 2D entities into the Eyeshot2D design viewport whenever
' the collection raises ModelUpdated. The constructor builds the table, wires the handler and save
' binding, then blocks in ShowDialog, and Edit reports whether the table was saved after the
' window closes. The handler is removed again on Closed.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports devDept.Graphics

Public Class WPFStiffenerCustom

#Region "Properties"
    Private ReadOnly Property UserInputDG As UCUserInputDG
    Private ReadOnly Property Stiffener As StiffenerCustomCol
    Private ReadOnly Property UserInputsDG() As IUserInputs
#End Region

#Region "Constructors"

    Sub New(ByRef UserInputClass As IUserInputs,
            windowTitle As String,
            minWidth As Double, minHeight As Double,
            ShowButtons As Boolean, ShowControls As Boolean,
            readOnlyForm As Boolean)

        InitializeComponent()
        _UserInputsDG = UserInputClass
        ' The cast requires the passed object to be a StiffenerCustomCol. Any other type throws
        ' here, and Edit catches that, shows the error and returns False.
        _Stiffener = CType(UserInputClass, StiffenerCustomCol)

        _UserInputDG = New UCUserInputDG(UserInputClass, ShowButtons, ShowControls, readOnlyForm)

        Me.DataContext = UserInputDG

        Grid.SetRow(UserInputDG, 1)
        Grid.SetColumn(UserInputDG, 1)
        GridUC.Children.Add(UserInputDG)

        AddHandler Stiffener.ModelUpdated, AddressOf ModelUpdate

        Me.Title = windowTitle
        Me.MinHeight = minHeight
        Me.MinWidth = minWidth
        Me.Height = minHeight
        Me.Width = minWidth

        UpdateSaveBinding()

        ' ShowDialog blocks until the window closes, so UserInputDG.Saved already holds its final
        ' value when Edit reads it.
        Me.ShowDialog()

    End Sub

    Private Sub Window_Closed(ByVal sender As Object, e As EventArgs) Handles Me.Closed
        RemoveHandler Stiffener.ModelUpdated, AddressOf ModelUpdate
    End Sub

    Public Shared Function Edit(ByRef userInputClass As IUserInputs,
                                ByVal windowTitle As String,
                                Optional ByVal minWidth As Double = 500,
                                Optional ByVal minHeight As Double = 450,
                                Optional ByVal ShowControls As Boolean = True
                               ) As Boolean
        Try
            Dim WPFSTI = New WPFStiffenerCustom(userInputClass, windowTitle, minWidth, minHeight, True, ShowControls, False)
            Return WPFSTI.UserInputDG.Saved
        Catch ex As Exception
            WPFError.ShowMessage(ex)
            Return False
        End Try
    End Function

#End Region

#Region "Implimentation"

    Private Sub ModelUpdate()
        ' Drawing errors are only logged, between start and end markers, and are not rethrown to
        ' the caller.
        Try
            With Stiffener
                .Entities2D(Eyeshot2D.VPDesign)
            End With
        Catch ex As Exception
            ValretroLogAppend("WPFStiffenerCustom Model Drawing Error Start:", False)
            ValretroLogAppend(ex.Message.ToString(), False)
            ValretroLogAppend("WPFStiffenerCustom Model Drawing Error End", False)

        End Try

    End Sub

    Private Sub WPFUserInputDG_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        SizeToContent = SizeToContent.WidthAndHeight
        ' The viewport control is created before the first draw, and ZoomFit runs after
        ' ModelUpdate so the fit covers the entities just drawn.
        Eyeshot2D.VPDesign.CreateControl()
        Eyeshot2D.ShowOriginAndCoordinates()
        ModelUpdate()
        Eyeshot2D.VPDesign.ZoomFit()
        Eyeshot2D.VPDesign.Invalidate()
    End Sub

    Private Sub UpdateSaveBinding()
        SaveButtonBinding(UserInputDG.SaveButton, New Object() {UserInputsDG})
    End Sub

#End Region

#Region "Privates"


#End Region
End Class

' Controls a SaveButton's enabled state and tooltip. SaveButtonBinding binds IsEnabled and ToolTip
' to the SaveEnabled and SaveToolTips properties of each data context through the two multi-value
' converters. A PreviewKeyDown handler added by AddSaveOverRide turns the shared SaveOverRide flag
' on for five minutes with Alt+Shift+O, or off with Alt+Shift+P, and then refreshes the button's
' IsEnabled binding.
Imports System.Runtime.CompilerServices
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.Windows.Input
Imports System.Windows.Threading

Public Module SaveButtonHelper
    ''' <summary>
    ''' This timer is module-wide, so every registered window shares one countdown.
    ''' </summary>
    Private WithEvents SaveOverRideTimer As New DispatcherTimer
    Public SaveOverRide As Boolean = False
    Private Sub RefreshTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveOverRideTimer.Tick
        SaveOverRide = False
        SaveOverRideTimer.Stop()
    End Sub

    Public Sub SaveOverRide_PreviewKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        If IsAltDown(e) AndAlso IsShiftDown(e) AndAlso IsKeyDown(e, Key.O) Then
            SaveOverRide = True
            UpdateSaveEnabled(sender)
            SaveOverRideTimer.Stop()
            ' Stop then Start restarts the countdown, so each Alt+Shift+O press gives five minutes
            ' from that press.
            SaveOverRideTimer.Interval = New TimeSpan(0, 5, 0)
            SaveOverRideTimer.Start()
        ElseIf IsAltDown(e) AndAlso IsShiftDown(e) AndAlso IsKeyDown(e, Key.P) Then
            SaveOverRide = False
            UpdateSaveEnabled(sender)
            SaveOverRideTimer.Stop()
        End If
        ' This runs after every key. For a master user the countdown is always stopped, so the
        ' override lasts until Alt+Shift+P.
        If Valretro_ApplicationInfo.IsValretroMasterUser Then SaveOverRideTimer.Stop()
    End Sub

    Private Sub UpdateSaveEnabled(ByVal sender As Object)
        Try
            Dim w As Window = System.Windows.Window.GetWindow(sender)
            Dim startButton As Button = FindChild(Of Button)(w, "SaveButton")
            Dim be As BindingExpression = BindingOperations.GetBindingExpression(startButton, UIElement.IsEnabledProperty)
            ' Forces the IsEnabled multibinding to re-read its sources now. A missing window,
            ' button or binding is silently skipped.
            If be IsNot Nothing Then be.UpdateTarget()
        Catch ex As Exception

        End Try
    End Sub

    <Extension()> Public Sub AddSaveOverRide(w As Window)
        AddHandler w.PreviewKeyDown, AddressOf SaveOverRide_PreviewKeyDown
    End Sub

    <Extension()> Public Sub AddSaveOverRide(U As UserControl)
        AddHandler U.PreviewKeyDown, AddressOf SaveOverRide_PreviewKeyDown
    End Sub

    <Extension()> Public Sub SaveButtonBinding(SaveButton As Button, DataContext As Object)
        SaveButtonBinding(SaveButton, {DataContext})
    End Sub

    <Extension()> Public Sub SaveButtonBinding(SaveButton As Button, DataContexts As IEnumerable(Of Object))
        Dim SaveEnabledMultiBinding As New MultiBinding With {
            .Converter = New BooleanMultiValueConverter()
        }
        Dim ToolTipsMultiBinding As New MultiBinding With {
            .Converter = New ToolTipMultiValueConverter
        }
        For Each DataContext In DataContexts
            ' Adds one child binding per data context, in matching order. Two contexts whose
            ' SaveEnabled values are True and False leave the button disabled.
            SaveEnabledMultiBinding.Bindings.Add(New System.Windows.Data.Binding("SaveEnabled") With {.Source = DataContext})
            ToolTipsMultiBinding.Bindings.Add(New System.Windows.Data.Binding("SaveToolTips") With {.Source = DataContext})
        Next
        SaveEnabledMultiBinding.NotifyOnSourceUpdated = True
        SaveButton.SetBinding(Button.IsEnabledProperty, SaveEnabledMultiBinding)
        SaveButton.SetBinding(Button.ToolTipProperty, ToolTipsMultiBinding)
    End Sub
End Module

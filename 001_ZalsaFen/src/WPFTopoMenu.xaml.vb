' Implements a modal dialog for choosing a topographic feature (none, 2-D ridge, escarpment or 3-D
' hill, each upwind or downwind, or a manually entered Kzt) and its Lh, H and X dimensions.
' LaunchForm clones the caller's object into a private working copy and shows the dialog. The load
' handler fills the controls from that copy, converting elevations to display units. BtnSave_Click
' writes the controls back and closes the dialog. When ShowDialog returns, the working copy is
' cloned back into the caller's ByRef variable.
Imports System.Windows
Imports System.Windows.Media
Imports ZalsaDex

''' <summary>
''' Logique d'interaction pour WPFTopoMenu.xaml
''' </summary>
Partial Public Class WPFTopoMenu

#Region "Declaration"
    ''' <summary>
    ''' Working copy that the controls edit. The caller's object is only replaced when LaunchForm
    ''' returns.
    ''' </summary>
    Private Topographic As New ClsTopographic()
    ''' <summary>
    ''' Display-unit factor for elevations, set on load. Stored values are multiplied by it for
    ''' display and typed values are divided by it on save.
    ''' </summary>
    Private ElFac As Single
    ''' <summary>
    ''' When this is Nothing, the help button is collapsed.
    ''' </summary>
    Private Help As ClsOutput_Collection

#End Region 'Declaration

#Region "Methodes"
    ''' <summary>
    ''' Blocks in ShowDialog until Close is called. The caller's variable is then overwritten with a
    ''' clone whether the user saved or cancelled; a cancel hands back an unchanged copy of the
    ''' input.
    ''' </summary>
    Public Sub LaunchForm(ByRef _Topographic As ClsTopographic, _Help As ClsOutput_Collection)
        Topographic = _Topographic.Clone
        Help = _Help
        BtnHelp.Visibility = If(Help Is Nothing, Visibility.Collapsed, Visibility.Visible)
        ShowDialog()
        _Topographic = Topographic.Clone
    End Sub

#End Region 'Methodes

#Region "Events"

    ''' <summary>
    ''' Manual Kzt mode enables and focuses the Kzt box and hides the dimension panel. Leaving it
    ''' greys the box out and shows the dimensions again.
    ''' </summary>
    Private Sub RdKztChecked_Handler(sender As Object, e As RoutedEventArgs)
        If RdKzt.IsChecked Then
            TxtKzt.IsEnabled = True
            spDimension.Visibility = Visibility.Collapsed
            TxtKzt.Background = Brushes.White
            TxtKzt.Focus()
        Else
            TxtKzt.IsEnabled = False
            spDimension.Visibility = Visibility.Visible
            TxtKzt.Background = Brushes.LightGray
        End If
    End Sub

    Private Sub WPFTopoMenu_Load(sender As Object, e As RoutedEventArgs)

        Try
            ' Formats the value 1 through the elevation unit and parses it back, which gives the
            ' multiplier from stored to displayed units. For example, if ElFac were 2, a stored Lh
            ' of 10 would display as 20.
            ElFac = CSng(Unit.Elevation.Flex3.SendStrToForm(1, False, False))

            TxtLh.Text = Unit.Elevation.Places3.SendStrToForm(Topographic.Lh * ElFac, False, False)
            TxtH.Text = Unit.Elevation.Places3.SendStrToForm(Topographic.H * ElFac, False, False)
            TxtX.Text = Unit.Elevation.Places3.SendStrToForm(Topographic.X * ElFac, False, False)

            ' TopographicType codes 0 to 6 map one-to-one to the radio buttons, matching the codes
            ' written in BtnSave_Click. Any other code leaves none of these buttons checked.
            If Topographic.TopographicType = 0 Then
                RdNone.IsChecked = True

            ElseIf Topographic.TopographicType = 1 Then

                Rd2DRidgeUp.IsChecked = True
            ElseIf Topographic.TopographicType = 2 Then

                Rd2DRidgeDown.IsChecked = True
            ElseIf Topographic.TopographicType = 3 Then

                RdEscarpUp.IsChecked = True
            ElseIf Topographic.TopographicType = 4 Then

                RdEscarpDown.IsChecked = True
            ElseIf Topographic.TopographicType = 5 Then

                Rd3DHillUp.IsChecked = True
            ElseIf Topographic.TopographicType = 6 Then

                Rd3DHillDown.IsChecked = True
            End If

            ' Manual Kzt is restored on its own, after the type button has been checked.
            If Topographic.Manual_Kzt Then
                RdKzt.IsChecked = True
                TxtKzt.Text = Unit.None.Places3.SendStrToForm(Topographic.KztValue, False, False)
            End If

            LblElev.Content = Unit.Elevation.Flex3.Units
            LblElev1.Content = Unit.Elevation.Flex3.Units
            LblElev2.Content = Unit.Elevation.Flex3.Units

        Catch ex As Exception
            ' Any failure while populating leaves the remaining controls at their designer
            ' defaults, and the dialog still opens.
            ValretroBox.Show("Exception" & ex.Message, CStr(0), MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
        End Try
    End Sub

    Private Sub RadioButtonsChecked_Handler(sender As Object, e As RoutedEventArgs)
        ' The dimension panel is shown for every choice except "none".
        spDimension.Visibility = If(RdNone.IsChecked, Visibility.Collapsed, Visibility.Visible)

        If RdKzt.IsChecked Then
            TxtKzt.IsEnabled = True
            TxtKzt.Background = Brushes.White

        Else
            TxtKzt.IsEnabled = False
            TxtKzt.Background = Brushes.LightGray
        End If
    End Sub

    Private Sub BtnSave_Click(sender As Object, e As EventArgs) Handles BtnSave.Click
        ' Snapshot taken so that a failure partway through can restore the fields already written.
        Dim Original As ClsTopographic = Topographic.Clone
        Try
            If RdNone.IsChecked Then
                Topographic.HillType = "No Obstruction"
                Topographic.StrucLoc = "N/A"
                Topographic.Topographic = False
                Topographic.TopographicType = 0
                Topographic.SelectedTopography = "None"
            End If

            If Rd3DHillDown.IsChecked Then
                Topographic.HillType = "3-D Axisymetrical Hill"
                Topographic.StrucLoc = "3D Hill Downwind"
                Topographic.Topographic = True
                Topographic.TopographicType = 6
                Topographic.SelectedTopography = "3D Hill"
            End If

            If Rd3DHillUp.IsChecked Then
                Topographic.HillType = "3-D Axisymetrical Hill"
                Topographic.StrucLoc = "3D Hill Upwind"
                Topographic.Topographic = True
                Topographic.TopographicType = 5
                Topographic.SelectedTopography = "3D Hill"
            End If

            If RdEscarpDown.IsChecked Then
                Topographic.HillType = "2-D ESCARPMENT"
                Topographic.StrucLoc = "Escarpment Downwind"
                Topographic.Topographic = True
                Topographic.TopographicType = 4
                Topographic.SelectedTopography = "Escarpment"
            End If

            If RdEscarpUp.IsChecked Then
                Topographic.HillType = "2-D ESCARPMENT"
                Topographic.StrucLoc = "Escarpment Upwind"
                Topographic.Topographic = True
                Topographic.TopographicType = 3
                Topographic.SelectedTopography = "Escarpment"
            End If

            If Rd2DRidgeDown.IsChecked Then
                Topographic.HillType = "2-D RIDGE"
                Topographic.StrucLoc = "2D Ridge Downwind"
                Topographic.Topographic = True
                Topographic.TopographicType = 2
                Topographic.SelectedTopography = "2D Ridge"
            End If

            If Rd2DRidgeUp.IsChecked Then
                Topographic.HillType = "2-D RIDGE"
                Topographic.StrucLoc = "2D Ridge Upwind"
                Topographic.Topographic = True
                Topographic.TopographicType = 1
                Topographic.SelectedTopography = "2D Ridge"
            End If

            ' Runs after the type blocks, so the "Manual" labels override theirs. TopographicType
            ' itself keeps whatever value a type block or the earlier state gave it.
            If RdKzt.IsChecked Then
                TxtKzt.IsEnabled = True
                Topographic.Manual_Kzt = True
                Topographic.Topographic = True
                Topographic.SelectedTopography = "Manual"
                Topographic.StrucLoc = "Manual"
                Topographic.HillType = "Manual"
                Topographic.KztValue = Unit.None.Places3.GetValFromForm(TxtKzt.Text)
            Else
                Topographic.Manual_Kzt = False
            End If

            ' Dividing by ElFac undoes the load-time scaling. With ElFac 2, an entry of 20 is
            ' stored as 10.
            Topographic.Lh = Unit.Elevation.Places3.GetValFromForm(TxtLh.Text / ElFac)
            Topographic.H = Unit.Elevation.Places3.GetValFromForm(TxtH.Text / ElFac)
            Topographic.X = Unit.Elevation.Places3.GetValFromForm(TxtX.Text / ElFac)

            ' The dialog only closes when every assignment above succeeds.
            Close()

        Catch ex As Exception
            ' On failure the working copy reverts and the dialog stays open, so the user can
            ' correct the input.
            Topographic = Original
            ValretroBox.Show("Exception" & ex.Message, CStr(0), MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
        End Try

    End Sub

    ''' <summary>
    ''' Key filtering is delegated to the validator. Any exception it raises is shown in a message
    ''' box rather than propagated to WPF.
    ''' </summary>
    Private Sub NumericInput_Handler(sender As Object, e As Input.KeyEventArgs)
        Try
            TextBoxValidator.DoubleNoSign(sender, e)
        Catch ex As Exception
            ValretroBox.Show("Exception" & ex.Message, CStr(0), MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
        End Try
    End Sub


    ''' <summary>
    ''' Closes the dialog without writing any controls back to the working copy.
    ''' </summary>
    Private Sub BtnCancel_Click(sender As Object, e As RoutedEventArgs) Handles BtnCancel.Click
        Close()
    End Sub

    Private Sub BtnHelp_Click(sender As Object, e As RoutedEventArgs) Handles BtnHelp.Click

    End Sub


#End Region 'Events

End Class

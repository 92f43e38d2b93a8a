' Dialog that edits a ClsParapet object in place. Launch_Form sets the Parapet property before
' showing the window modally, and the Loaded handler then copies the object's height, parapet
' flag, porosity and manual value into the controls. Radio button changes call Update_Form, which
' shows or hides the dependent inputs. Save writes the control values back to the same object and
' closes the window.
Imports System.Windows
Imports System.Windows.Input
Imports ZalsaDex
Imports ZalsaDex.PublicUnits

''' <summary>
''' Interaction logic for wpfParapet.xaml
''' </summary>
Partial Public Class WPFParapet
    Private Property Parapet As ClsParapet
    Public Shared Sub Launch_Form(ByRef _Parapet As ClsParapet)
        ' The initializer assigns Parapet before ShowDialog, so the Loaded handler can read it.
        ' Save writes to the passed object itself, and nothing is held back for a cancel.
        Dim parapetForm As New WPFParapet With {.Parapet = _Parapet}
        parapetForm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Hidden, unlike Collapsed, keeps each control's layout space, so toggling does not move the
    ''' other controls.
    ''' </summary>
    Private Sub Update_Form()
        If RdBtnParapet.IsChecked Then
            grpPorosity.Visibility = Visibility.Visible
            LblParapetHt.Visibility = Visibility.Visible
            TxtParapetHt.Visibility = Visibility.Visible
        Else
            grpPorosity.Visibility = Visibility.Hidden
            LblParapetHt.Visibility = Visibility.Hidden
            TxtParapetHt.Visibility = Visibility.Hidden
        End If
        If RdManual.IsChecked Then
            LblManual.Visibility = Visibility.Visible
            TxtManual.Visibility = Visibility.Visible
        Else
            LblManual.Visibility = Visibility.Hidden
            TxtManual.Visibility = Visibility.Hidden
        End If
    End Sub

#Region "Events"

    Private Sub ParapetWindow_Loaded(sender As Object, e As RoutedEventArgs)
        Try
            LblParapetHt.Content = "Parapet Height " + Unit.Length.Ft_m_3places.UnitParenthesis
            TxtParapetHt.Text = Unit.Length.Ft_m_3places.SendStrToForm(Parapet.Parapet_Ht)
            If Parapet.IsParapet Then
                RdBtnParapet.IsChecked = True
            Else
                RdBtnNoParapet.IsChecked = True
            End If
            ' Any other value, including the "Manual" and "None" that save can write, selects the
            ' manual option.
            Select Case Parapet.Porosity
                Case "Solid"
                    RdSolid.IsChecked = True
                Case "Low"
                    RdLow.IsChecked = True
                Case "High"
                    RdHigh.IsChecked = True
                Case Else
                    RdManual.IsChecked = True
            End Select
            ' Str puts a leading space before non-negative numbers, so 0.5 is shown as " 0.5".
            TxtManual.Text = Str(Parapet.Manual_GCPi)
            App.ParapetCount = 0
        Catch ex As Exception
            ValretroBox.Show("Exception" + ex.Message, 0, MessageBoxButton.OK)
        End Try

    End Sub

    Private Sub RadioButtosChecked_Handler(sender As Object, e As RoutedEventArgs)
        Update_Form()
    End Sub

    Private Sub BtnSave_Click(sender As Object, e As EventArgs) Handles BtnSave.Click
        Try
            With Parapet

                ' This converts the text back from the displayed unit, reversing the SendStrToForm
                ' call made on load.
                .Parapet_Ht = Unit.Length.Ft_m_3places.GetValFromForm(TxtParapetHt.Text)
                ' Val reads only the leading number, so "1.5x" gives 1.5 and "abc" gives 0.
                .Manual_GCPi = Val(TxtManual.Text)

                ' The flag is read from the no-parapet button, while porosity is chosen by testing
                ' the parapet button.
                .IsParapet = Not RdBtnNoParapet.IsChecked
                If RdBtnParapet.IsChecked Then
                    If RdSolid.IsChecked Then
                        .Porosity = "Solid"
                    ElseIf RdLow.IsChecked Then
                        .Porosity = "Low"
                    ElseIf RdHigh.IsChecked Then
                        .Porosity = "High"
                    ElseIf RdManual.IsChecked Then
                        .Porosity = "Manual"
                    End If
                Else
                    ' On reload, "None" matches no case above and so selects the manual option.
                    .Porosity = "None"
                End If
            End With
            Me.Close()
        Catch ex As Exception
            ValretroBox.Show("Exception" + ex.Message, 0, MessageBoxButton.OK)
        End Try
    End Sub

    Private Sub NumericInput_Handler(sender As Object, e As KeyEventArgs)
        Try
            TextBoxValidator.DoubleNoSign(sender, e)
        Catch ex As Exception
            ValretroBox.Show("Exception" + ex.Message, 0, MessageBoxButton.OK)
        End Try
    End Sub
#End Region

End Class

' Converts a wind speed given for one gust duration and recurrence interval into the speed for
' another, using presets named after design codes or values typed by hand. Setup_Standards fills
' the preset list, and the load handler picks a source and target preset and seeds the text boxes.
' After that, every edit to an input box or change of selection reruns Convert, which reads the
' boxes back and asks the source preset for the new velocity. The Convert_Values flag stops
' Convert from running until loading has filled the boxes.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Markup
Imports System.Windows.Input

Public Class WPFWindConversion

    Private Property Wind_From As New ClsWindConversion
    Private Property Wind_To As New ClsWindConversion
    Private ReadOnly Property Wind_Col As New ClsWindConversion_Collection
    ''' <summary>
    ''' While False, Convert returns at once, so TextChanged events raised while the boxes are
    ''' filled during load do not convert half-set values.
    ''' </summary>
    Private Property Convert_Values As Boolean = False

    Private Sub WPFWindSpeedConversion_Loaded(sender As Object, e As Windows.RoutedEventArgs)
        Try
            Convert_Values = False

            Setup_Standards()

            RdBtnStdWindCodes.IsChecked = True
            Wind_From = Wind_Col(4)
            Wind_To = Wind_Col(7)
            CmbConFrom.SelectedItem = Wind_From.Description
            CmbCOnTo.SelectedItem = Wind_To.Description

            ' Str gives a leading space for non-negative numbers, as in " 100". Val skips that
            ' space when the text is read back.
            TxtOrigSpeed.Text = Str(100)
            TxtOrigSpeed.Focus()
            ' Selecting all of the text lets the first keystroke replace the default speed.
            TxtOrigSpeed.Select(0, TxtOrigSpeed.Text.Length)
            TxtOrigGust.Text = Str(Wind_From.Gust_Sec)
            TxtOrigRec.Text = Str(Wind_From.Recurrence)

            TxtNewGust.Text = Str(Wind_To.Gust_Sec)

            ' Set before TxtNewRec is filled, so that assignment's TextChanged already triggers a
            ' conversion. The explicit Convert call that follows repeats it.
            Convert_Values = True
            TxtNewRec.Text = Wind_To.Recurrence.ToString()

            Convert()

        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try
    End Sub

    Private pDialog As PrintDialog
    Private Sub BtnPrintForm_Click(sender As Object, e As RoutedEventArgs) Handles BtnPrintForm.Click
        Try
            ' ShowDialog returns a nullable Boolean, and the window is printed only when the user
            ' confirms.
            pDialog = New PrintDialog
            If pDialog.ShowDialog Then pDialog.PrintVisual(Window1, "print window")
        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try
    End Sub

    Private Sub Convert()
        Try
            If Convert_Values = False Then Exit Sub

            ' Val reads the leading numeric part and returns 0 for empty or non-numeric text, so a
            ' blank box gives 0 rather than an exception; "12abc" gives 12.
            Wind_From.Velocity = Val(TxtOrigSpeed.Text)
            Wind_From.Gust_Sec = Val(TxtOrigGust.Text)
            Wind_From.Recurrence = Val(TxtOrigRec.Text)

            Dim New_Gust = Val(TxtNewGust.Text)
            Dim New_Recurrence = Val(TxtNewRec.Text)

            ' The source preset, now holding the typed speed, gust and recurrence, computes the
            ' speed for the target gust and recurrence.
            Dim New_Vel = Wind_From.Convert_Wind_Speed(New_Gust, New_Recurrence)

            ' "#.##" shows at most two decimals and drops trailing zeros: 87.456 shows "87.46" and
            ' 90 shows "90".
            TxtNewSpeed.Text = Format(New_Vel, "#.##")
        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' TxtNewSpeed is not in this list, so writing the result does not rerun Convert.
    ''' </summary>
    Private Sub TxtVelocity_TextChanged(sender As Object, e As TextChangedEventArgs) Handles TxtOrigGust.TextChanged, TxtOrigSpeed.TextChanged, TxtOrigRec.TextChanged, TxtNewRec.TextChanged, TxtNewGust.TextChanged
        Convert()
    End Sub

    Private Sub Setup_Standards()
        ' Clearing first keeps repeated loads from duplicating presets or combo entries.
        Wind_Col.Clear()

        Wind_Col.Add("ASCE 7-93", 1, 50, 50, True)
        Wind_Col.Add("ASCE 7-95", 1, 3, 50, True)
        Wind_Col.Add("ASCE 7-98", 1, 3, 50, True)
        Wind_Col.Add("ASCE 7-02", 1, 3, 50, True)
        Wind_Col.Add("ASCE 7-05 (All Categories)", 1, 3, 50, True)
        Wind_Col.Add("ASCE 7-10 (Category I)", 1, 3, 300, False)
        Wind_Col.Add("ASCE 7-10 (Category II)", 1, 3, 700, False)
        Wind_Col.Add("ASCE 7-10 (Category III & IV)", 1, 3, 1700, False)
        Wind_Col.Add("ASCE 7-16 (Category I)", 1, 3, 300, False)
        Wind_Col.Add("ASCE 7-16 (Category II)", 1, 3, 700, False)
        Wind_Col.Add("ASCE 7-16 (Category III)", 1, 3, 1700, False)
        Wind_Col.Add("ASCE 7-16 (Category IV)", 1, 3, 3000, False)
        Wind_Col.Add("ASCE 7-22 (Category I)", 1, 3, 300, False)
        Wind_Col.Add("ASCE 7-22 (Category II)", 1, 3, 700, False)
        Wind_Col.Add("ASCE 7-22 (Category III)", 1, 3, 1700, False)
        Wind_Col.Add("ASCE 7-22 (Category IV)", 1, 3, 3000, False)
        Wind_Col.Add("BS CP 3 Ch 5", 1, 3, 50, False)
        Wind_Col.Add("BS 6399 Pt 2 1997", 1, 3600, 50, False)
        Wind_Col.Add("CICIND 1999", 1, 600, 50, False)
        Wind_Col.Add("CICIND 2010", 1, 600, 50, False)
        Wind_Col.Add("NBCC 2010", 1, 3600, 50, False)
        Wind_Col.Add("NBCC 2015", 1, 3600, 50, False)

        CmbConFrom.Items.Clear()
        CmbCOnTo.Items.Clear()
        ' Both combos list the descriptions in collection order, and later selections are matched
        ' back to presets by that text.
        For Each Wind In Wind_Col
            CmbConFrom.Items.Add(Wind.Description)
            CmbCOnTo.Items.Add(Wind.Description)
        Next
    End Sub

    ''' <summary>
    ''' When descriptions repeat, the last matching preset wins. Setting the text boxes already
    ''' fires Convert through TextChanged, and the final call covers selections that leave every box
    ''' unchanged.
    ''' </summary>
    Private Sub SelectionsChanged(sender As Object, e As EventArgs) Handles CmbConFrom.SelectionChanged, CmbCOnTo.SelectionChanged

        For Each Wind In Wind_Col
            If CmbConFrom.SelectedItem = Wind.Description Then
                Wind_From = Wind
                TxtOrigGust.Text = Str(Wind_From.Gust_Sec)
                TxtOrigRec.Text = Str(Wind_From.Recurrence)
            End If
            If CmbCOnTo.SelectedItem = Wind.Description Then
                Wind_To = Wind

                TxtNewGust.Text = Str(Wind_To.Gust_Sec)
                TxtNewRec.Text = Str(Wind_To.Recurrence)

            End If
        Next

        ' IsChecked is nullable, and a Nothing value is treated as not checked here.
        If RdBtnManual.IsChecked Then
            TxtOrigSpeed.Focus()
            TxtOrigSpeed.Select(0, TxtOrigSpeed.Text.Length)
        End If

        Convert()

    End Sub

    Private Sub Buttons_Checked(sender As Object, e As EventArgs) Handles RdBtnStdWindCodes.Checked, RdBtnManual.Checked
        LblConFrom.Visibility = RdBtnStdWindCodes.IsChecked.ToVisibility
        LblConTo.Visibility = RdBtnStdWindCodes.IsChecked.ToVisibility
        CmbConFrom.Visibility = RdBtnStdWindCodes.IsChecked.ToVisibility
        CmbCOnTo.Visibility = RdBtnStdWindCodes.IsChecked.ToVisibility

        TxtOrigGust.IsEnabled = RdBtnManual.IsChecked
        TxtOrigRec.IsEnabled = RdBtnManual.IsChecked


        TxtNewGust.IsEnabled = RdBtnManual.IsChecked
        TxtNewRec.IsEnabled = RdBtnManual.IsChecked

        ' Entering manual mode copies the source gust and recurrence to the target, so the result
        ' equals the input speed until the user edits them. Leaving manual mode restores the
        ' target preset's values.
        If RdBtnManual.IsChecked Then
            TxtNewGust.Text = TxtOrigGust.Text
            TxtNewRec.Text = TxtOrigRec.Text
        Else
            TxtNewGust.Text = Str(Wind_To.Gust_Sec)
            TxtNewRec.Text = Str(Wind_To.Recurrence)
        End If
    End Sub

    Private Sub BtnClose_Click(sender As Object, e As EventArgs) Handles BtnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Key filtering is left to TextBoxValidator.DoubleNoSign. With no Handles clause, this method
    ''' acts only on controls that attach it.
    ''' </summary>
    Private Sub NumericInput_Handler(sender As Object, e As KeyEventArgs)
        TextBoxValidator.DoubleNoSign(sender, e)
    End Sub
End Class

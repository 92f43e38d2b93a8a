' Runs a modal WPF dialog where the user picks how a guy wire ends at the deadman: closed spelter,
' open spelter, wire rope clips or a take-up. The user also chooses whether the adjustment size is
' auto-calculated or manually overridden. Edit creates the window, and the constructor does the
' work in order: tooltips, a clone of the guy set, a starting end-connection efficiency, binding,
' the modal dialog, and on save a write-back of hardware and efficiency to the caller's guy set.
' Panel clicks set the hardware's three selection strings together, then UpdateSelected redraws
' the labels from them.
Option Strict On
Option Explicit On
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media

Public Class WPFDdmConnHelp

    ''' <summary>
    ''' Set only by the Save button; the constructor reads it after ShowDialog returns to decide
    ''' whether to write back, and Edit returns it.
    ''' </summary>
    Private Property Saved As Boolean = False
    ''' <summary>
    ''' Clone of the caller's guy set; the click handlers read its cable diameter and wire type to
    ''' validate a choice.
    ''' </summary>
    Private Property GuySet As ClsGuySet
    ''' <summary>
    ''' Hardware object of the clone and the window's DataContext; every panel click and the
    ''' auto/manual choice write into it, and it becomes the caller's GuyHardware on save.
    ''' </summary>
    Private Property HardInst As ClsGuyHardware
    ''' <summary>
    ''' End connection efficiency written to DeMEff on save: 1 for spelter or take-up, 0.8 for rope
    ''' clips, otherwise the value already stored on the guy set.
    ''' </summary>
    Private Property Eff As Double
    Private Property CommonItemList As List(Of Object) = New List(Of Object)
    ''' <summary>
    ''' The help texts are shared, so the tooltips set in the constructor and the Help document show
    ''' the same wording.
    ''' </summary>
    Public Shared ReadOnly Property HelpClosedSpelter As String = "The guy wire is terminated with a closed spelter socket, and the adjustment is made with a Jaw-Jaw Turnbuckle.  " _
        & "This could be used with wire rope of structural bridge strand, but is more common with structural bridge strand.  It has an end connection efficiency of 100%."

    Public Shared ReadOnly Property HelpOpenSpelter As String = "The guy wire is terminated with a open spelter socket, and the adjustment is made with a Jaw-Eye Turnbuckle.  " _
        & "This could be used with wire rope of structural bridge strand, but is more common with structural bridge strand.  It has an end connection efficiency of 100%. "
    Public Shared ReadOnly Property HelpWireRope As String = "The guy wire is terminated with a wire rope clips and a thimble, and the adjustment is made with a Jaw-Jaw Turnbuckle.  " _
        & "This option is the most popular to use when a wire rope is used.  It can only be used with wire rope because the cable must be flexible enough to bend it back and loop it through the thimble.  " _
        & "Even wire rope becomes difficult to bend when the diameter gets large, above 1.5 inch [37 mm].  " _
        & "The disadvantage to this option is that the end connection efficiency is 80%, and so the cable sometimes must be increased in size to compensate."

    Public Shared ReadOnly Property HelpTakeUp As String = "The take-up is a special device where the guy wire terminates directly into the takeup, and the take-up also handles the adjustment.  " _
            & "A take-up is most commonly used with bridge strand, but could also be used with wire rope.  It is used when a large amount of adjustment is needed, which is attractive because it allows " _
            & "for greater flexibility in case the guy wire length is not accurate.  One common manufacturer is Esco Corporation.  This has an end connection efficiency of 100%."

    Public Shared ReadOnly Property HelpAuto As String = "Selecting Auto Calculated will automatically size the turnbuckle based upon the breaking strength divided by " _
            & "an appropriate safety factor.  The safety factor used will be based upon that specified on the Guy Wire settings form.  " _
            & "If a suitable size is not available which meets this criteria, then the largest size available will be selected. If a take-up is selected then it is " _
            & "automatically suitable for the full capacity of the cable, the only choice is the length of the take-up.  The auto option will sipmly select " _
            & "the longest length available, since it provides the maximum amount of field adjustment; however, the user can " _
            & "override this and select a shorter length if desired by selecting the manual override option."

    Public Shared ReadOnly Property HelpManual As String = "Selecting Manual Override will allow the designer to manually select the turnbuckle size.  " _
            & "Based upon the turnbuckle size selected, the calculations will be performed when performing the analysis to determine if the selection is adequate.  " _
            & "If a take-up is selected, then the capacity is automatically suitable for the full capacity of the cable.  The length of the take-up is selected by the user.  " _
            & "Since the only adjustment in cable length is through the take-up, it is generally recommended to use a longer adjustment length since it provides greater flexibility during construction."

    Public Shared ReadOnly Property HelpAdjustment As String = "The adjustment could either be a turnbuckle or take-up, and both are used to connect the guy wires to the " _
            & "deadman (guy wire anchor) and provide a way to adjust the length and apply tension to the guy wire.  " _
            & "The adjustment must have a suitable working capacity to accommodate the maximum load acting on the guy wires, or this can be conservatively sized to the worst case.  " _
            & "The worst case is what is considered when the 'Auto Calculated' option is selected.  If a take-up is selected, then the take-up is already designed to handle the full capacity of the guy wire, " _
            & "the only choise is the length of the take-up. "

    ''' <summary>
    ''' Builds a new collection on every read: a bold centred header, an introduction, then for each
    ''' topic a blue title line followed by its wrapped help text, with blank lines between. The
    ''' topic order here is the order the user sees.
    ''' </summary>
    Public Shared ReadOnly Property Help As ClsOutput_Collection
        Get
            Dim H As New ClsOutput_Collection()
            H.AddHdr(0, "Deadman Adjustment", "Deadman Adjustment Help", "", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12.0, HTMLFontStyle.Bold)
            H.AddBlank()
            H.AddLineMulti("The guy wire is attached to the deadman, and some hardware is needed in order to adjust the tension in the cable." _
                           & "  Most often this is a turnbuckle, but in some instances a Take-Up is used.  Generally a longer turnbuckle/take-up is used to give greater " _
                           & "adjustment in the field in the event that the guy wire length is not accurate.  Here are the most common options for terminating a guy wire at the deadman anchor:", Nothing, HorizontalAlignment.Left, 12.0, HTMLFontStyle.Regular, 105)
            H.AddBlank()
            H.AddLine("Closed Spelter w/Jaw-Jaw Turnbuckle", Colors.Blue, HorizontalAlignment.Left, 12.0, HTMLFontStyle.Regular)
            H.AddLineMulti(HelpClosedSpelter, Nothing, HorizontalAlignment.Left, 12.0, HTMLFontStyle.Regular, 105)
            H.AddBlank()
            H.AddLine("Open Spelter w/ Jaw-Eye Turnbuckle", Colors.Blue, HorizontalAlignment.Left, 12.0, HTMLFontStyle.Regular)
            H.AddLineMulti(HelpOpenSpelter, Nothing, HorizontalAlignment.Left, 12.0, HTMLFontStyle.Regular, 105)
            H.AddBlank()
            H.AddLine("Wire Rope Clips w/ Jaw-Jaw Turnbuckle", Colors.Blue, HorizontalAlignment.Left, 12.0, HTMLFontStyle.Regular)
            H.AddLineMulti(HelpWireRope, Nothing, HorizontalAlignment.Left, 12.0, HTMLFontStyle.Regular, 105)
            H.AddBlank()
            H.AddLine("Take-up", Colors.Blue, HorizontalAlignment.Left, 12.0, HTMLFontStyle.Regular)
            H.AddLineMulti(HelpTakeUp, Nothing, HorizontalAlignment.Left, 12.0, HTMLFontStyle.Regular, 105)
            H.AddBlank()
            H.AddLine("Adjustment Size (Turnbuckle / Take-up)", Colors.Blue, HorizontalAlignment.Left, 12.0, HTMLFontStyle.Regular)
            H.AddLineMulti(HelpAdjustment, Nothing, HorizontalAlignment.Left, 12.0, HTMLFontStyle.Regular, 105)
            H.AddBlank()
            H.AddLine("Auto Calculated", Colors.Blue, HorizontalAlignment.Left, 12.0, HTMLFontStyle.Regular)
            H.AddLineMulti(HelpAuto, Nothing, HorizontalAlignment.Left, 12.0, HTMLFontStyle.Regular, 105)
            H.AddBlank()
            H.AddLine("Manual Override", Colors.Blue, HorizontalAlignment.Left, 12.0, HTMLFontStyle.Regular)
            H.AddLineMulti(HelpManual, Nothing, HorizontalAlignment.Left, 12.0, HTMLFontStyle.Regular, 105)
            H.AddBlank()
            Return H.With()
        End Get
    End Property

    ''' <summary>
    ''' Entry point for callers. Creating the window runs the whole dialog, because the constructor
    ''' calls ShowDialog and blocks until it closes, so Saved is final when it is read. On an
    ''' exception the error is shown and Nothing is returned, which as a Boolean is False, so
    ''' callers treat it as not saved.
    ''' </summary>
    Public Shared Function Edit(ByRef _GuySet As ClsGuySet) As Boolean
        Try
            Dim Win = New WPFDdmConnHelp(_GuySet)

            Return Win.Saved

        Catch ex As Exception

            ZalsaDex.WPFError.ShowMessage(ex)

            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Marks a label as the current choice; UpdateSelected calls this for at most one label, after
    ''' resetting all four.
    ''' </summary>
    Private Sub SelectTextBlock(item As TextBlock)
        item.Text = "Selected"
        item.Background = Brushes.LightGreen
    End Sub

    Private Sub UnSelectTextBlock(item As TextBlock)
        item.Text = "Select"
        item.Background = Brushes.LightBlue
    End Sub

    ''' <summary>
    ''' Derives the highlighted panel only from the strings Adj, AdjType and DMTermination, so a
    ''' click handler must set all three before calling it. Example: Turnbuckle, Jaw-Eye and Spelter
    ''' highlight the open spelter label, show the turnbuckle size box and hide the take-up box.
    ''' </summary>
    Private Sub UpdateSelected()

        ' Clearing every label first means a previous choice never stays highlighted.
        UnSelectTextBlock(LblSelectClosedSpelter)
        UnSelectTextBlock(LblSelectOpenSpelter)
        UnSelectTextBlock(LblSelectWireRope)
        UnSelectTextBlock(LblSelectTakeUp)

        If HardInst.Adj = "Turnbuckle" AndAlso HardInst.AdjType = "Jaw-Jaw" AndAlso HardInst.DMTermination = "Spelter" Then
            SelectTextBlock(LblSelectClosedSpelter)
            ShackleSizeComboBoxTurnbuckle.Visibility = Visibility.Visible
            ShackleSizeComboBoxTakeUp.Visibility = Visibility.Hidden
        ElseIf HardInst.Adj = "Turnbuckle" AndAlso HardInst.AdjType = "Jaw-Eye" AndAlso HardInst.DMTermination = "Spelter" Then
            SelectTextBlock(LblSelectOpenSpelter)
            ShackleSizeComboBoxTurnbuckle.Visibility = Visibility.Visible
            ShackleSizeComboBoxTakeUp.Visibility = Visibility.Hidden
        ElseIf HardInst.Adj = "Turnbuckle" AndAlso HardInst.AdjType = "Jaw-Jaw" AndAlso HardInst.DMTermination = "Rope Clips" Then
            SelectTextBlock(LblSelectWireRope)
            ShackleSizeComboBoxTurnbuckle.Visibility = Visibility.Visible
            ShackleSizeComboBoxTakeUp.Visibility = Visibility.Hidden
        ElseIf HardInst.Adj = "Take Up" AndAlso HardInst.AdjType = "Open Strand" AndAlso HardInst.DMTermination = "Not Applicable" Then
            SelectTextBlock(LblSelectTakeUp)
            ShackleSizeComboBoxTurnbuckle.Visibility = Visibility.Hidden
            ShackleSizeComboBoxTakeUp.Visibility = Visibility.Visible

        Else
        End If

        ' A combination matching none of the four leaves every label unselected and both size
        ' boxes' visibility as it was. With manual override on, the checks below look for the case
        ' where only the size box of the other adjustment kind has a selection.
        If HardInst.OverrideTurnbuckleSize = True Then
            Select Case HardInst.Adj
                Case "Turnbuckle"
                    If ShackleSizeComboBoxTurnbuckle.SelectedIndex = -1 AndAlso ShackleSizeComboBoxTakeUp.SelectedIndex <> -1 Then
                        HardInst.OverrideTurnbuckleSize = False
                        HardInst.OverrideTurnbuckleSize = True
                    End If
                Case "Take Up"
                    If ShackleSizeComboBoxTakeUp.SelectedIndex = -1 AndAlso ShackleSizeComboBoxTurnbuckle.SelectedIndex <> -1 Then
                        ' In that case AdjSize is replaced with a fixed size string.
                        HardInst.AdjSize = "96"
                    End If
            End Select

        End If


    End Sub

    ''' <summary>
    ''' Order matters here. HardInst must be assigned before the auto/manual buttons are checked,
    ''' because their Checked handler writes to it. The DataContext and selection state must also be
    ''' set before ShowDialog blocks.
    ''' </summary>
    Public Sub New(ByRef _GuySet As ClsGuySet)
        InitializeComponent()

        ' Each option's heading and picture carry the same text as that option's section in the
        ' Help document.
        HeadingClosedSpelter.ToolTip = HelpClosedSpelter
        ClosedSpelterImage.ToolTip = HelpClosedSpelter

        HeadingOpenSpelter.ToolTip = HelpOpenSpelter
        OpenSpelterImage.ToolTip = HelpOpenSpelter

        HeadingWireRope.ToolTip = HelpWireRope
        WireRopeImage.ToolTip = HelpWireRope

        HeadingTakeUp.ToolTip = HelpTakeUp
        TakeUpImage.ToolTip = HelpTakeUp

        ShackleSizeComboBoxTakeUp.ToolTip = HelpAdjustment
        ShackleSizeComboBoxTurnbuckle.ToolTip = HelpAdjustment
        txtAuto.ToolTip = HelpAuto
        txtManual.ToolTip = HelpManual

        ' Edits go to the object returned by Clone. The caller's _GuySet is only assigned in the
        ' Saved branch after the dialog closes, so Cancel skips those assignments.
        Me.GuySet = _GuySet.Clone

        HardInst = GuySet.GuyHardware

        ' Start from the efficiency of the termination already stored, so saving without a panel
        ' click keeps a matching value.
        Select Case HardInst.DMTermination
            ' Example: a stored termination of Rope Clips starts Eff at 0.8. An unrecognised
            ' termination keeps the guy set's existing DeMEff.
            Case "Rope Clips"
                Eff = 0.8
            Case "Spelter", "Not Applicable"
                Eff = 1
            Case Else
                Eff = _GuySet.DeMEff
        End Select

        ' For these two cable types the rope clip option is removed from the layout entirely, not
        ' just hidden.
        Select Case GuySet.Cable.CableType
            Case "STRUCTURAL STRAND", "STRUCTURAL WIRE ROPE"
                Me.WireRopePanel.Visibility = Visibility.Collapsed
        End Select

        ' Checking either button raises ShackleAuto_Checked, which writes the same flag back into
        ' HardInst.
        If HardInst.OverrideTurnbuckleSize = True Then
            Me.ShackleManual.IsChecked = True
        Else
            Me.ShackleAuto.IsChecked = True
        End If

        ' The window's binding source is the hardware object being edited.
        Me.DataContext = HardInst
        UpdateSelected()
        ' Blocks here until Save, Cancel or the window is closed.
        ShowDialog()

        If Saved Then
            ' Parent is pointed at the caller's guy set, since the hardware was taken from the
            ' clone.
            If _GuySet IsNot Nothing Then
                _GuySet.GuyHardware = Me.HardInst
                _GuySet.GuyHardware.Parent = _GuySet
                ' Eff starts from the stored termination at open and is updated by the panel click
                ' handlers.
                _GuySet.DeMEff = Eff
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds the Help document fresh on each click and hands it to the shared viewer under its
    ''' title.
    ''' </summary>
    Private Sub HelpButton_Click(sender As Object, e As RoutedEventArgs) Handles HelpButton.Click


        Call WPFOutput.ViewHelp("Deadman Adjustment Help", Help)

    End Sub

    ''' <summary>
    ''' Saved must be set before Close, because the constructor reads it as soon as ShowDialog
    ''' returns.
    ''' </summary>
    Private Sub SaveButton_Click(sender As Object, e As EventArgs) Handles SaveButton.Click
        Saved = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Saved stays False, so nothing is written back; closing the window any other way has the same
    ''' result.
    ''' </summary>
    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Handles Checked for both buttons. The flag always follows the manual button, and a null
    ''' IsChecked counts as False.
    ''' </summary>
    Private Sub ShackleAuto_Checked(sender As Object, e As RoutedEventArgs) Handles ShackleAuto.Checked, ShackleManual.Checked

        HardInst.OverrideTurnbuckleSize = ShackleManual.IsChecked.GetValueOrDefault()

    End Sub

    ''' <summary>
    ''' Closed spelter means full efficiency with a Jaw-Jaw turnbuckle. Exceptions are reported to
    ''' the user instead of escaping the event.
    ''' </summary>
    Private Sub ClosedSpelterPanel_MouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs) Handles ClosedSpelterPanel.MouseLeftButtonDown
        Try
            Eff = 1
            Me.HardInst.DMTermination = "Spelter"
            Me.HardInst.Adj = "Turnbuckle"
            Me.HardInst.AdjType = "Jaw-Jaw"
            Call UpdateSelected()

        Catch ex As Exception

            ZalsaDex.WPFError.ShowMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Differs from the closed spelter choice only in AdjType, which is what UpdateSelected uses to
    ''' tell the two apart.
    ''' </summary>
    Private Sub OpenSpelterPanel_MouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs) Handles OpenSpelterPanel.MouseLeftButtonDown
        Try
            Eff = 1
            Me.HardInst.DMTermination = "Spelter"
            Me.HardInst.Adj = "Turnbuckle"
            Me.HardInst.AdjType = "Jaw-Eye"
            Call UpdateSelected()

        Catch ex As Exception

            ZalsaDex.WPFError.ShowMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rope clips are refused for STRAND wire, and for EXIWRC, IWRC or FIBER above 2.25 inch. For
    ''' example, a 2.5 inch IWRC shows the message and keeps the previous choice, while other wire
    ''' types pass without a diameter check.
    ''' </summary>
    Private Sub WireRopePanel_MouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs) Handles WireRopePanel.MouseLeftButtonDown
        Try

            Select Case GuySet.Type_Guy(0)
                Case "STRAND"
                    ValretroBox.Show("When the WIRE TYPE = 'STRAND' then the END TERMINATION cannot use Rope Clips.  " _
                                & "Please make another selection.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)

                    Exit Sub
                Case "EXIWRC", "IWRC", "FIBER"
                    If GuySet IsNot Nothing AndAlso GuySet.Cable.Diameter_Inch > 2.25 Then
                        ValretroBox.Show("The Guy Diameter is greater than 2.25 inches (63.5 mm) therefore the End Termination can not use Rope Clips.")
                        Exit Sub
                    End If
            End Select

            ' Only reached once validation passes, so a refused click leaves Eff and the hardware
            ' unchanged.
            Eff = 0.8
            Me.HardInst.DMTermination = "Rope Clips"
            Me.HardInst.Adj = "Turnbuckle"
            Me.HardInst.AdjType = "Jaw-Jaw"
            Call UpdateSelected()

        Catch ex As Exception

            ZalsaDex.WPFError.ShowMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Take-ups are refused for diameters from 0.1875 to 0.5 inch inclusive: 0.375 is refused,
    ''' while 0.625 and also 0.125 are accepted.
    ''' </summary>
    Private Sub TakeUpPanel_MouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs) Handles TakeUpPanel.MouseLeftButtonDown
        Try
            If GuySet.Cable.Diameter_Inch >= 0.1875 And GuySet.Cable.Diameter_Inch <= 0.5 Then
                ValretroBox.Show("There is not a Take Up for the Wire Diameter specified.  Please select another option.", "Unavailable Size", MessageBoxButton.OK, MessageBoxImage.Error)
                Exit Sub
            End If


            ' A take-up uses full efficiency, no deadman termination and Open Strand as its type,
            ' the exact combination UpdateSelected expects for the take-up label.
            Eff = 1
            Me.HardInst.DMTermination = "Not Applicable"
            Me.HardInst.Adj = "Take Up"
            Me.HardInst.AdjType = "Open Strand"
            Call UpdateSelected()

        Catch ex As Exception

            ZalsaDex.WPFError.ShowMessage(ex)
        End Try
    End Sub

End Class

' A modal WPF dialog edits how a guy wire ends at the stack and the end connection efficiency that
' follows from that choice. The constructor clones the caller's guy set and binds the clone's
' hardware to the window. It then shows itself modally, and once the dialog closes with Saved set,
' it copies the hardware and efficiency back into the caller's guy set. Clicking a termination
' panel writes the choice into the hardware and calls UpdateSelected, which restyles the panels
' and shows or hides the shackle grid. SaveAndExit turns the choice into Eff, while the key and
' text-change handlers keep the custom box as an integer from 0 to 100 followed by a percent sign.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Public Class WPFStkConnHelp

    ''' <summary>
    ''' Only SaveAndExit sets this to True. The constructor reads it after ShowDialog returns to
    ''' decide whether to write back, and Edit returns it.
    ''' </summary>
    Public Property Saved As Boolean = False
    ''' <summary>
    ''' Working copy of the caller's guy set. Its Cable and StkEff are read here, and its hardware
    ''' becomes HardInst.
    ''' </summary>
    Private Property GuySet As ClsGuySet
    ''' <summary>
    ''' Serves as the window's DataContext. The click and check handlers write the termination and
    ''' the shackle override flag into it.
    ''' </summary>
    Public Property HardInst As ClsGuyHardware
    ''' <summary>
    ''' Efficiency as a fraction: 1 for spelter, 0.8 for rope clips, or the custom percent divided
    ''' by 100. It is copied to StkEff on save.
    ''' </summary>
    Public Property Eff As Double = 0


    ''' <summary>
    ''' Text of the efficiency box as it was before the latest key press, restored by TextChanged
    ''' when an edit produces an invalid value.
    ''' </summary>
    Private Property OldValue As String


    ''' <summary>
    ''' These texts feed both the constructor's tooltips and the Help document, so the two always
    ''' show the same wording.
    ''' </summary>
    Public Shared ReadOnly Property HelpSpelter As String = "A spelter is a permanent end connection to the guy wire, which has 100% end connection efficiency.  This is the most common hardware for termination at the stack connection."
    Public Shared ReadOnly Property HelpRopeClips As String = "A rare connection at the stack is to use a shackle with wire rope clips.  This attachment is not always desirable, because it puts wire rope clips at a location which is generally inaccessible and can not be easily inspected of maintained.  This connection also brings the undesirable end connection efficiency of 80%; however, if wire rope clips are installed both at the Stack and Deadman connection, then the designer only needs to consider the efficiency to be 80% overall."
    Public Shared ReadOnly Property HelpCustom As String = "Since there are many different types of possibilities for guy wire terminations, it is not possible to accommodate every option in this software.  The custom option is added to allow the designer to specify a custom end connection efficiency as needed."
    Public Shared ReadOnly Property HelpAuto As String = "Selecting Auto Calculated will automatically size the shackle based upon the breaking strength divided by an appropriate safety factor.  The safety factor used will be based upon that specified on the Guy Wire settings form.  If a suitable size is not available which meets this criteria, then the largest size available will be selected. "
    Public Shared ReadOnly Property HelpManual As String = "Selecting Manual Override will allow the designer to manually select the shackle size.  Based upon the shackle size selected, the calculations will be performed when performing the analysis to determine if the selection is adequate.  "
    Public Shared ReadOnly Property HelpShackle As String = "The shackle is used to connect the guy wires to the guy lug.  The shackle must have a suitable working capacity to accommodate the maximum load acting on the guy wires, or this can be conservatively sized to the worst case.  The worst case is what is considered when the 'Auto Calculated' option is selected.  The guy lug must also be designed to accommodate the shackle, the hole must be large enough for the pin and the thickness of the lug must fit well between the jaws of the shackle."


    ''' <summary>
    ''' Builds a fresh document on every read: a header, an intro paragraph, then for each option a
    ''' blue title, its indented text and a blank line.
    ''' </summary>
    Public Shared ReadOnly Property Help As ClsOutput_Collection
        Get
            With New ClsOutput_Collection
                .AddHdr(0, "Stack Adjustment", "Stack Adjustment Help")
                .AddBlank()
                .AddLineMulti("TThe guy wire can connect to a stack in a couple of different ways.  Since all adjustment of the guy wire tension is typically handled at the deadman, the stack connection is typically fairly simple.  Here are the most common options:", Align:=Windows.HorizontalAlignment.Left, TextIndent:=105)
                .AddBlank()
                .AddLine("Stack Spelter", Colors.Blue, Windows.HorizontalAlignment.Left)
                .AddLineMulti(HelpSpelter, Align:=Windows.HorizontalAlignment.Left, TextIndent:=105)
                .AddBlank()
                .AddLine("Stack Rope Clips", Colors.Blue, Windows.HorizontalAlignment.Left)
                .AddLineMulti(HelpRopeClips, Align:=Windows.HorizontalAlignment.Left, TextIndent:=105)
                .AddBlank()
                .AddLine("Custom", Colors.Blue, Windows.HorizontalAlignment.Left)
                .AddLineMulti(HelpCustom, Align:=Windows.HorizontalAlignment.Left, TextIndent:=105)
                .AddBlank()
                .AddLine("Shackle Size", Colors.Blue, Windows.HorizontalAlignment.Left)
                .AddLineMulti(HelpShackle, Align:=Windows.HorizontalAlignment.Left, TextIndent:=105)
                .AddBlank()
                .AddLine("Auto Calculated", Colors.Blue, Windows.HorizontalAlignment.Left)
                .AddLineMulti(HelpAuto, Align:=Windows.HorizontalAlignment.Left, TextIndent:=105)
                .AddBlank()
                .AddLine("Manual Override", Colors.Blue, Windows.HorizontalAlignment.Left)
                .AddLineMulti(HelpManual, Align:=Windows.HorizontalAlignment.Left, TextIndent:=105)
                .AddBlank()
                Return .With
            End With
        End Get
    End Property


    Public Sub New(ByRef _GuySet As ClsGuySet)

        ' This call is required by the designer.
        InitializeComponent()

        HeadingSpelterLabel.ToolTip = HelpSpelter
        SpelterImage.ToolTip = HelpSpelter

        HeadingRopeLabel.ToolTip = HelpRopeClips
        RopeImage.ToolTip = HelpRopeClips

        HeadingCustomLabel.ToolTip = HelpCustom
        CustomImageLabel.ToolTip = HelpCustom

        ShackleSizeComboBox.ToolTip = HelpShackle
        txtAuto.ToolTip = HelpAuto
        txtManual.ToolTip = HelpManual

        ' One tooltip is shared by the efficiency label and both percent labels. The text box gets
        ' an extra note on how to enter the value.
        Dim tempstring = "End Connection Efficiency, 100% would be a perfect connection where the connection is as strong as the guy wire itself."
        lblEffeciency.ToolTip = tempstring
        lblper1.ToolTip = tempstring
        lblper2.ToolTip = tempstring
        CustomEffTextBox.ToolTip = tempstring & "  Since custom has been specified, the end connection efficiency must be manually specified by the user.  Enter it as a percentage, for example 80% is entered as '80'."

        ' Add any initialization after the InitializeComponent() call.
        GuySet = _GuySet.Clone

        HardInst = GuySet.GuyHardware
        ' Setting Text raises TextChanged, which appends the percent sign, so for example StkEff
        ' 0.8 shows "80%".
        CustomEffTextBox.Text = GuySet.StkEff * 100
        ' For structural strand or structural wire rope, the rope clip panel is collapsed so it
        ' cannot be clicked.
        Select Case GuySet.Cable.CableType
            Case "STRUCTURAL STRAND", "STRUCTURAL WIRE ROPE"
                StkClips.Visibility = Visibility.Collapsed
        End Select

        ' Setting IsChecked raises the shared Checked handler, which writes the override flag back
        ' and picks the first shackle size if none is selected.
        If HardInst.OverrideShackleSize Then
            ShackleManual.IsChecked = True
        Else
            ShackleAuto.IsChecked = True
        End If

        ' XAML bindings on the window resolve against the hardware object.
        DataContext = HardInst

        If HardInst IsNot Nothing Then
            UpdateSelected()
            ' For example, StkEff 0.85 is shown as "85%".
            CustomEffTextBox.Text = (GuySet.StkEff * 100).ToString & "%"
        End If


        CustomEffTextBox.Focus()
        ' Selects every character except the last one, so typing replaces the number while the
        ' trailing percent sign stays.
        CustomEffTextBox.Select(0, CustomEffTextBox.Text.Length - 1)

        ' Blocks until the window closes; the write-back below runs only after that.
        ShowDialog()

        ' Cancel closes without setting Saved, so nothing is copied back. Parent is reassigned so
        ' the hardware points at the caller's set rather than the clone.
        If Saved Then
            If _GuySet IsNot Nothing Then
                _GuySet.GuyHardware = HardInst
                _GuySet.GuyHardware.Parent = _GuySet
                _GuySet.StkEff = Eff
            End If
        End If

    End Sub

    Private Sub HelpButton_Click(sender As Object, e As Windows.RoutedEventArgs) Handles HelpButton.Click
        WPFOutput.ViewHelp("Stack Guy Wire Attachment Help", Help)
    End Sub
    Private Sub SaveButton_Click(sender As Object, e As EventArgs) Handles SaveButton.Click
        SaveAndExit()
    End Sub

    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        Close()
    End Sub

    ''' <summary>
    ''' Handles both radio buttons: checking Manual sets the override flag to True, and checking
    ''' Auto sets it to False.
    ''' </summary>
    Private Sub ShackleAuto_Checked(sender As Object, e As Windows.RoutedEventArgs) Handles ShackleAuto.Checked, ShackleManual.Checked
        HardInst.OverrideShackleSize = ShackleManual.IsChecked.GetValueOrDefault()

        ' Guarantees a shackle size is selected once either option is chosen.
        If ShackleSizeComboBox.SelectedIndex = -1 Then ShackleSizeComboBox.SelectedIndex = 0
    End Sub

    Private Sub StkSpelt_MouseLeftButtonDown(sender As Object, e As Windows.Input.MouseButtonEventArgs) Handles StkSpelt.MouseLeftButtonDown
        HardInst.StackTermination = "Spelter"
        UpdateSelected()
    End Sub

    Private Sub StkClips_MouseLeftButtonDown(sender As Object, e As Windows.Input.MouseButtonEventArgs) Handles StkClips.MouseLeftButtonDown
        HardInst.StackTermination = "Rope Clips"
        UpdateSelected()
    End Sub

    Private Sub StkCustom_MouseLeftButtonDown(sender As Object, e As Windows.Input.MouseButtonEventArgs) Handles StkCustom.MouseLeftButtonDown
        HardInst.StackTermination = "Custom"
        UpdateSelected()
    End Sub

    ''' <summary>
    ''' Building the window shows it modally, so by the time Saved is read the user has closed it.
    ''' Any exception is displayed and reported as not saved.
    ''' </summary>
    Public Shared Function Edit(ByRef _GuySet As ClsGuySet) As Boolean
        Try
            Dim GuyHelp As New WPFStkConnHelp(_GuySet)

            Return GuyHelp.Saved

        Catch ex As Exception
            WPFError.ShowMessage(ex)
            Return False
        End Try

    End Function

    Private Sub SelectTextBlock(ByVal item As TextBlock)
        item.Text = "Selected"
        item.Background = Media.Brushes.LightGreen
    End Sub

    Private Sub UnSelectTextBlock(ByVal item As TextBlock)
        item.Text = "Select"
        item.Background = Media.Brushes.LightBlue
    End Sub

    ''' <summary>
    ''' Resets all three indicators first, then highlights the one matching the stored termination.
    ''' The shackle grid is visible only for rope clips. A value matching no case leaves all three
    ''' unselected and the grid's visibility unchanged.
    ''' </summary>
    Private Sub UpdateSelected()
        UnSelectTextBlock(LblSelectSpelter)
        UnSelectTextBlock(LblSelectRope)
        UnSelectTextBlock(LblSelectCustom)

        Select Case HardInst.StackTermination
            Case "Spelter"
                SelectTextBlock(LblSelectSpelter)
                ShackleSizeGrid.Visibility = Visibility.Hidden
            Case "Rope Clips"
                SelectTextBlock(LblSelectRope)
                ShackleSizeGrid.Visibility = Visibility.Visible
            Case "Custom"
                SelectTextBlock(LblSelectCustom)
                ShackleSizeGrid.Visibility = Visibility.Hidden
        End Select

    End Sub

    ''' <summary>
    ''' Any failed check exits early and leaves the dialog open with Saved still False.
    ''' </summary>
    Private Sub SaveAndExit()
        Try
            Select Case HardInst.StackTermination
                Case "Spelter"
                    Eff = 1
                Case "Rope Clips"
                    If GuySet IsNot Nothing Then
                        ' A 2.5 inch guy is rejected here, while exactly 2.25 inches is accepted.
                        If GuySet.Cable.Diameter_Inch > 2.25 Then
                            ValretroBox.Show("The Guy Diameter is greater than 2.25 inches (63.5 mm) therefore the Guy Termination may not by 'Rope Clips'.")
                            Exit Sub
                        End If
                    End If
                    Eff = 0.8
                Case "Custom"
                    ' "0%" or a bare "%" means no value was entered. For example, "75%" is trimmed
                    ' to "75" and becomes Eff 0.75.
                    If CustomEffTextBox.Text = "0%" OrElse CustomEffTextBox.Text = "%" Then
                        ValretroBox.Show("Please Enter the Custom Efficiency Percentage before Using the Custom Connection Type.")
                        CustomEffTextBox.Focus()
                        Exit Sub
                    End If
                    Eff = 0
                    ' If parsing fails, Eff stays 0.
                    Double.TryParse(CustomEffTextBox.Text.TrimEnd("%"c), Eff)
                    Eff = Eff / 100
            End Select

            Saved = True
            Close()
        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try
    End Sub

    Private Sub CustomEffTextBox_PreviewKeyDown(sender As Object, e As System.Windows.Input.KeyEventArgs) Handles CustomEffTextBox.PreviewKeyDown
        TextBoxValidator.IntegerNoSign(sender, e)
        ' Captures the text before this key changes it, so TextChanged can roll back an invalid
        ' edit.
        OldValue = DirectCast(sender, TextBox).Text
    End Sub

    Private Sub CustomEffTextBox_TextChanged(sender As Object, e As EventArgs) Handles CustomEffTextBox.TextChanged
        Dim txtbox = CType(sender, TextBox)
        Dim tempstring = txtbox.Text

        ' Places the caret one position back, so after a rollback it sits where it was before the
        ' rejected character.
        Dim _start As Integer = txtbox.SelectionStart - 1

        ' Drops the last character, assumed to be the percent sign, so for example "85%" becomes
        ' "85".
        If tempstring <> "%" And tempstring.Contains("%") Then
            tempstring = tempstring.Remove(tempstring.Length - 1, 1)
        End If

        Dim value As Integer
        Integer.TryParse(tempstring, value)

        ' Reverts when the number leaves the range 0 to 100 or the percent sign is no longer last.
        ' For example, typing 1 into "85%" gives "851", and typing after the sign gives "85%5";
        ' both revert. Unparseable text parses as 0 and is kept.
        If Not (value >= 0 And value <= 100) OrElse (txtbox.Text.Contains("%") AndAlso Not txtbox.Text.EndsWith("%")) Then
            CustomEffTextBox.Text = OldValue
            CustomEffTextBox.SelectionStart = _start
        End If

        ' Re-adds a deleted percent sign and puts the caret just before it, so clearing the box
        ' leaves "%".
        If CustomEffTextBox.Text.Contains("%") = False Then
            CustomEffTextBox.Text += "%"
            CustomEffTextBox.SelectionStart = CustomEffTextBox.Text.Length - 1
        End If
    End Sub
End Class

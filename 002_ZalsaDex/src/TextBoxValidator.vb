Option Strict On
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

''' <summary>
''' This class limits what characters can be entered in the text box.
''' </summary>
''' <remarks></remarks>
Public Class TextBoxValidator

    ''' <summary>
    ''' Determines whether what a key press should be accepted (i.e. allowed to be entered 
    ''' into the text box). 
    ''' </summary>
    ''' <param name="sender">The <see cref="TextBox"/> whose text will be changed.</param>
    ''' <param name="e">The <see cref="Input.KeyEventArgs"/> instance containing the event data.</param>
    ''' <param name="inputType">Describes what can and cannot be entered in the text box</param>
    ''' <remarks>This is the explicit way of <see cref="TextBoxValidator"/> that implements the logic common to other methods.</remarks>
    Private Shared Sub [Validate_NumericInput](sender As Object, e As Input.KeyEventArgs, inputType As NumericInputType)
        Try
            ' A lone Alt or Ctrl modifier, or Shift+Insert (paste), leaves the key unfiltered. Other
            ' Shift keys and combinations such as Ctrl+Shift go on to the checks below.
            If e.KeyboardDevice.Modifiers.In({ModifierKeys.Alt, ModifierKeys.Control}) OrElse (e.KeyboardDevice.Modifiers = ModifierKeys.Shift AndAlso e.Key = Key.Insert) Then Exit Sub

            Dim txtBox As TextBox = DirectCast(sender, TextBox)

            Dim oldText As String = txtBox.Text
            Dim selLen As Integer = txtBox.SelectionLength
            Dim selStart As Integer = txtBox.SelectionStart

            ' The selection is cut out, so testText is the text as it would be if the key replaced
            ' the selection.
            Dim textBeforeText As String = oldText.Substring(0, selStart)
            Dim textAfterText As String = oldText.Substring(selStart + selLen)

            ' With no selection, Delete removes one character after the caret and Back removes one
            ' before it, so testText matches the result of the key.
            If e.Key.In(Key.Delete) And selLen = 0 And textAfterText.Count > 0 Then textAfterText = textAfterText.Substring(1)
            If e.Key.In(Key.Back) And selLen = 0 And textBeforeText.Count > 0 Then textBeforeText = textBeforeText.Substring(0, textBeforeText.Count - 1)

            Dim testText As String = textBeforeText + textAfterText

            Dim textAfterCursor As String = ""
            ' This is the character just after the selection end, not after the caret start.
            If (selStart + selLen) < oldText.Length Then textAfterCursor = oldText(selStart + selLen)
            Dim textBeforeCursor As String = ""
            ' This is the character just before the selection end, which equals the caret position
            ' only when nothing is selected.
            If selStart + selLen - 1 >= 0 Then textBeforeCursor = oldText(selStart + selLen - 1)

            'noninteger inputs should not be inhibited by pressing the decimal key
            Select Case e.Key
                Case Key.Delete, Key.Back
                    Navigation(sender, e)
                Case Key.Tab, Key.Escape, Key.Left, Key.Right, Key.Home, Key.End, Key.Enter, Key.Up, Key.Down
                    Navigation(sender, e)
                Case Key.OemPeriod, Key.Decimal
                    Select Case inputType
                        Case NumericInputType.IntegerSignInput, NumericInputType.IntegerNoSignInput
                            e.Handled = True
                        Case Else
                            ' testText omits the selected text. For example, "1.5" with ".5"
                            ' selected accepts a '.', because testText is "1".
                            If testText.Contains(".") Then
                                e.Handled = True
                                ' An existing '.' right after the caret is stepped over instead of
                                ' being duplicated.
                                If textAfterCursor = "." Then Forms.SendKeys.SendWait("{Right}") ''if already is a decimal then slide cursor to the right
                            Else
                                e.Handled = False
                            End If
                    End Select

                Case Key.OemMinus, Key.OemPlus, Key.Subtract, Key.Add
                    PositiveNegativeSign(sender, e, inputType)
                Case Key.D0 To Key.D9, Key.NumPad0 To Key.NumPad9
                    e.Handled = (e.KeyboardDevice.Modifiers = ModifierKeys.Shift)

                Case Key.E  'e = 101
                    Select Case inputType
                        Case NumericInputType.ScientificNoSignInput, NumericInputType.ScientificSignInput
                            ' Only one exponent marker is allowed, in either case.
                            If testText.ToUpper.Contains("E") Then 'is already an e
                                e.Handled = True
                                If textAfterCursor = "E" Or textAfterCursor = "e" Then Forms.SendKeys.SendWait("{Right}") ''if already is an e then slide cursor to the right
                            End If
                        Case Else : e.Handled = True
                    End Select
                Case Else
                    ' Letters other than E, space and all other keys are rejected.
                    e.Handled = True
            End Select

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The sender must be a TextBox. Any exception inside the validator is swallowed, and the key
    ''' then passes.
    ''' </summary>
    Public Shared Sub IntegerSign(sender As Object, e As Input.KeyEventArgs)
        Validate_NumericInput(sender, e, NumericInputType.IntegerSignInput)
    End Sub

    Public Shared Sub IntegerNoSign(sender As Object, e As Input.KeyEventArgs)
        Validate_NumericInput(sender, e, NumericInputType.IntegerNoSignInput)
    End Sub

    Public Shared Sub [DoubleSign](sender As Object, e As Input.KeyEventArgs)
        Validate_NumericInput(sender, e, NumericInputType.DoubleSignInput)
    End Sub

    Public Shared Sub [DoubleNoSign](sender As Object, e As Input.KeyEventArgs)
        Validate_NumericInput(sender, e, NumericInputType.DoubleNoSignInput)
    End Sub

    Public Shared Sub [ScientificSign](sender As Object, e As Input.KeyEventArgs)
        Validate_NumericInput(sender, e, NumericInputType.ScientificSignInput)
    End Sub

    Public Shared Sub [ScientificNoSign](sender As Object, e As Input.KeyEventArgs)
        Validate_NumericInput(sender, e, NumericInputType.ScientificNoSignInput)
    End Sub

    ''' <summary>
    ''' Only navigation keys are adjusted here. Every other key keeps Handled False, so any text is
    ''' accepted.
    ''' </summary>
    Public Shared Sub [Strings](sender As Object, e As Input.KeyEventArgs)
        Navigation(sender, e)
    End Sub

    ''' <summary>
    ''' Shared function containing typical - and + key press logic 
    ''' </summary>
    ''' <param name="sender">The control for that is having input</param>
    ''' <param name="e">Key press event</param>
    ''' <param name="inputType">Allowed nummeric input types</param>
    ''' <remarks>INPUT RULE: Plus key adds sign if is not already there or if defined deletes the sign if is already there 
    ''' INPUT RULE: Minus key adds sign if is not already there or if defined deletes the sign if is already there </remarks>
    Private Shared Sub [PositiveNegativeSign](ByRef sender As Object, ByRef e As Input.KeyEventArgs, inputType As NumericInputType)
        Try
            Dim txt As TextBox = DirectCast(sender, TextBox)
            Dim oldText As String = txt.Text.Substring(0, txt.SelectionStart) + txt.Text.Substring(txt.SelectionStart + txt.SelectionLength)

            Dim textAfterCursor As String = ""
            If txt.SelectionStart + txt.SelectionLength < txt.Text.Length Then textAfterCursor = txt.Text(txt.SelectionStart + txt.SelectionLength)

            Dim textBeforeCursor As String = ""
            If txt.SelectionStart + txt.SelectionLength - 1 >= 0 Then textBeforeCursor = txt.Text(txt.SelectionStart + txt.SelectionLength - 1)

            Select Case inputType
                ' ScientificNoSignInput is listed here so that a sign is still possible in the
                ' exponent, though never at the start.
                Case NumericInputType.IntegerSignInput, NumericInputType.DoubleSignInput, NumericInputType.ScientificSignInput, NumericInputType.ScientificNoSignInput
                    Select Case e.Key
                        ' Shift+OemMinus is '_' and unshifted OemPlus is '=', and both are
                        ' rejected.
                        Case Key.OemMinus
                            If e.KeyboardDevice.Modifiers = ModifierKeys.Shift Then
                                e.Handled = True
                                Exit Sub
                            End If
                        Case Key.OemPlus
                            If Not (e.KeyboardDevice.Modifiers = ModifierKeys.Shift) Then
                                e.Handled = True
                                Exit Sub
                            End If
                    End Select

                    Select Case e.Key
                        Case Key.Subtract, Key.OemMinus
                            ' A '-' already after the caret is stepped over rather than doubled.
                            If textAfterCursor = "-" Then
                                e.Handled = True
                                Forms.SendKeys.SendWait("{RIGHT}")
                            ElseIf txt.SelectionStart = 0 And (inputType = NumericInputType.ScientificNoSignInput) Then
                                e.Handled = True
                            ElseIf textAfterCursor = "+" Then
                                e.Handled = False
                                Forms.SendKeys.SendWait("{DELETE}")
                            ElseIf txt.SelectionStart = 0 Then
                                e.Handled = False
                            ElseIf textBeforeCursor = "E" OrElse textBeforeCursor = "e" Then
                                e.Handled = False
                            Else
                                e.Handled = True
                            End If
                        Case Key.Add, Key.OemPlus
                            ' A '+' already after the caret is stepped over rather than doubled.
                            If textAfterCursor = "+" Then
                                e.Handled = True
                                Forms.SendKeys.SendWait("{RIGHT}")
                            ElseIf txt.SelectionStart = 0 And (inputType = NumericInputType.ScientificNoSignInput) Then
                                e.Handled = True
                            ElseIf txt.SelectionStart = 0 And (inputType = NumericInputType.ScientificSignInput) Then
                                e.Handled = False
                                If textAfterCursor = "-" Or textAfterCursor = "+" Then Forms.SendKeys.SendWait("{DELETE}")
                            ElseIf textAfterCursor = "-" And txt.SelectionStart = 0 Then
                                e.Handled = True
                                Forms.SendKeys.SendWait("{DELETE}")
                            ElseIf textAfterCursor = "-" And txt.SelectionStart > 0 Then
                                e.Handled = False
                                Forms.SendKeys.SendWait("{DELETE}")
                            ElseIf textBeforeCursor = "E" OrElse textBeforeCursor = "e" Then
                                e.Handled = False
                            Else
                                e.Handled = True
                            End If
                        Case Else
                    End Select
                Case Else
                    e.Handled = True
            End Select

        Catch ex As Exception
            ' If anything fails, the key is let through unfiltered.
            e.Handled = False
        End Try
    End Sub

    ''' <summary>
    ''' Process the navigational buttons
    ''' </summary>
    ''' <param name="sender">The control where input text comes from</param>
    ''' <param name="e">The event that was from the control</param>
    ''' <remarks></remarks>
    Private Shared Sub Navigation(ByRef sender As Object, ByRef e As Input.KeyEventArgs)
        Try
            Dim txtBox As TextBox = DirectCast(sender, TextBox)
            Select Case e.Key
                Case Key.Tab, Key.Escape : e.Handled = False 'Pass + send keystroke
                Case Key.Left
                    ' Left at the very start, with no selection, moves focus to the previous
                    ' control.
                    If txtBox.CaretIndex = 0 And txtBox.SelectionLength = 0 Then
                        e.Handled = True
                        'Send left tab 
                        Forms.SendKeys.SendWait("+{TAB}")
                    Else
                        e.Handled = False
                    End If
                Case Key.Right
                    ' Right at the end moves focus to the next control, whether or not text is
                    ' selected.
                    If txtBox.CaretIndex = txtBox.Text.Length Then
                        e.Handled = True
                        'Send tab 
                        Forms.SendKeys.SendWait("{TAB}")
                    Else
                        e.Handled = False
                    End If
                Case Key.Back, Key.Delete
                    e.Handled = False
                Case Key.End, Key.Home
                    e.Handled = False
                Case Key.Enter
                    ' Enter acts like Tab and moves focus to the next control.
                    e.Handled = True
                    Forms.SendKeys.SendWait("{TAB}")
                Case Key.Up, Key.Down
                    e.Handled = False
                ' Other keys are left alone, so Handled keeps whatever value it already had.
                Case Else
            End Select
        Catch ex As Exception
            e.Handled = False
        End Try
    End Sub

    ''' <summary>
    ''' When a user types in a textbox, for example: .1, and tabs away, then the cursor leaves an extra decimal point, this gets rid of it.
    ''' </summary>
    ''' <param name="sender">the textbox</param>
    ''' <param name="e">the event args</param>
    ''' <remarks>Usage: "AddHandler TextBox.LostFocus, AddressOf TextBoxValidator.EditedTextBoxNumbersLostFocusCleanup"</remarks>
    Public Shared Sub EditedTextBoxNumbersLostFocusCleanup(sender As Object, e As RoutedEventArgs)
        Dim tb As TextBox = DirectCast(sender, TextBox)
        ' Val reads only the leading number and gives 0 when there is none. For example, "1."
        ' becomes "1", ".1" becomes "0.1", "" becomes "0", and "1e3" becomes "1000".
        Dim txt As String = Val(tb.Text).ToString("R", System.Globalization.CultureInfo.InvariantCulture)
        ' The text is assigned only when it differs, so an unchanged box raises no TextChanged.
        If tb.Text <> txt Then tb.Text = txt
    End Sub

    Public Shared Sub UIElementDoNothing(sender As Object, e As RoutedEventArgs)
        'used to override other event handlers
    End Sub

    ''' <summary>
    ''' When the textbox gets focus, fully select the text in the box, so that it is overwritten by the next key press.
    ''' </summary>
    ''' <param name="Sender">the caller</param>
    ''' <param name="e">event args</param>
    Public Shared Sub [SelectAllOnFocus](ByVal Sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim datatext_box As TextBox = CType(Sender, TextBox)
        datatext_box.SelectAll()
    End Sub

    Public Shared Sub [SelectAllOnPreviewMouseLeftButtonDown](sender As Object, e As MouseButtonEventArgs)
        Dim tb As TextBox = CType(sender, TextBox)
        ' The first click only focuses and is swallowed, so the click doesn't place the caret over
        ' a select-all made on focus.
        If Not tb.IsFocused Then
            tb.Focus()
            e.Handled = True
        End If
    End Sub
End Class

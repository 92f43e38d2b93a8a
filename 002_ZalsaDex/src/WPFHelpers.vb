' Helpers for WPF screens: they rewrite TextBlock text as inlines through Parse, set radio
' buttons, visibility and DataGrid columns, ask whether to save before exiting, and open child
' windows. The child-window methods differ in how they treat the parent. One dims and blurs it
' behind a modal dialog, one hides it and returns at once, and one hides it behind a modal dialog
' placed at the same spot, then shows it again when the dialog closes.
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.Windows.Documents
Imports System.Windows.Media.Effects

Public Module WPFHelpers

    Public Sub UpdateScriptText(textBlock As TextBlock)
        ' Text is read before Inlines.Clear because a TextBlock's Text is built from its inlines,
        ' so clearing first would hand Parse an empty string.
        Dim txtBlock As String = textBlock.Text
        textBlock.Inlines.Clear()
        Dim newBlock As New List(Of Inline)
        Parse(txtBlock, newBlock, "sub", 12)
        textBlock.Inlines.AddRange(newBlock)
    End Sub
    ''' <summary>
    ''' This overload parses the supplied string and ignores whatever text the block already holds.
    ''' </summary>
    Public Sub UpdateScriptText(textBlock As TextBlock, textContent As String)
        textBlock.Inlines.Clear()
        Dim newBlock As New List(Of Inline)
        Parse(textContent, newBlock, "sub", 12)
        textBlock.Inlines.AddRange(newBlock)
    End Sub
    ''' <summary>
    ''' <para>Selects the radio button based on comparison</para>
    ''' <code>
    ''' SelectRadio(oValretro.LTR,radTrue,radFalse)
    '''</code>
    '''</summary>
    ''' <param name="comparer">Boolean value to be tested</param>
    ''' <param name="radioTrue">Radio value for a true result</param>
    ''' <param name="radioFalse">Radio value for a false result</param>
    Public Sub SelectRadio(comparer As Boolean, radioTrue As RadioButton, radioFalse As RadioButton)
        If comparer Then
            radioTrue.IsChecked = True
        Else
            radioFalse.IsChecked = True
        End If
    End Sub
    Public Sub Collapse(itemList As IEnumerable(Of UIElement))
        For Each itm In itemList
            itm.Visibility = Visibility.Collapsed
        Next
    End Sub
    Public Sub ShowContent(ByRef button As RadioButton, content As String, Optional visible As Visibility = Visibility.Visible)
        button.Content = content
        button.Visibility = visible
    End Sub
    ''' <param name="style">name of style to attach to the value .... (enter "myStyle,StyleableControlValue")</param>
    ''' <param name="bindMode">Default Binding Mode is TwoWay</param>
    Public Sub SetupDGItem(DG As DataGrid, header As String, binding As String, width As Integer, Optional style As Style = Nothing, Optional bindMode As BindingMode = BindingMode.TwoWay)
        Dim newColumn As New DataGridTextColumn() With {.Header = header, .Binding = New Binding(binding), .Width = width}
        If style IsNot Nothing Then newColumn.ElementStyle = style
        ' Binding is declared as BindingBase on the column, so it must be cast before Mode can be
        ' set.
        CType(newColumn.Binding, Binding).Mode = bindMode
        DG.Columns.Add(newColumn)
    End Sub

    Public Delegate Sub SaveFileDelegate()

    Public Function ConfirmExit(SaveFile As SaveFileDelegate) As Boolean
        ' Only Cancel returns False, which blocks the exit. Yes saves and then returns True. Any
        ' other result reaches the final Return True.
        Select Case ValretroBox.Show($"You are about to exit {Valretro_ApplicationInfo.AppInfo.Name}, would you like to save the changes made to the file?", "Save Changes?", MessageBoxButton.YesNoCancel, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
            Case MessageBoxResult.Cancel : Return False
            Case MessageBoxResult.Yes : SaveFile() : Return True
            Case MessageBoxResult.No : Return True
        End Select
        Return True
    End Function

    Public Sub UpdateOwner(currentWindow As Window)
        currentWindow.WindowStartupLocation = WindowStartupLocation.CenterOwner
        ' The owner is the first active window. DefaultIfEmpty adds MainWindow only when the
        ' window list is empty. If no window is active, the owner becomes Nothing.
        currentWindow.Owner = Application.Current.Windows.OfType(Of Window)().DefaultIfEmpty(Application.Current.MainWindow).FirstOrDefault(Function(x) x.IsActive)
    End Sub
    Private Sub OpenSubWindow(newWindow As Window, parent As Window)
        newWindow.Owner = parent
        newWindow.ShowInTaskbar = True
        parent.Opacity = 0.5
        parent.Effect = New BlurEffect
        ' ShowDialog blocks until the child closes, so opacity and blur are restored only after
        ' that.
        newWindow.ShowDialog()
        parent.Opacity = 1
        parent.Effect = Nothing
    End Sub
    Public Sub OpenSubWindowHidden(newWindow As Window, parent As Window)
        newWindow.Owner = parent
        newWindow.ShowInTaskbar = True
        parent.Hide()
        ' Show returns at once, and the parent stays hidden here.
        newWindow.Show()
        newWindow.Activate()
        newWindow.Focus()
    End Sub
    Public Sub OpenSubWindowReplace(newWindow As Window, parent As Window)

        ' The child grows to at least the parent's size and takes its top-left corner. For
        ' example, a parent of 800x600 and a child of 500x700 gives 800x700.
        If parent.Width > newWindow.Width Then newWindow.Width = parent.Width
        If parent.Height > newWindow.Height Then newWindow.Height = parent.Height
        With newWindow
            .Left = parent.Left
            .Top = parent.Top
            .Owner = parent
            .ShowInTaskbar = True
        End With
        parent.Hide()

        newWindow.ShowDialog()
        ' Runs only after the modal child has closed, bringing the hidden parent back to the
        ' front.
        parent.Show()
        parent.Activate()
        parent.Focus()

    End Sub


End Module

' Edits a bound list of user-input rows in a WPF DataGrid whose columns are built at run time.
' Loading a list validates it, keeps a Clone() of it as SourceClass and binds the live list itself
' as GridClass, so edits reach the caller's object directly. Columns come from the entries of the
' first row, or of a throwaway new row when the list is empty. The row buttons change GridClass in
' place, while Cancel and Reset rebuild it from deep clones of the snapshot. Preview key and mouse
' handlers move focus between cells and start editing, and Saved turns true only through the Save
' button.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Data
Imports System.Windows.Input
Public Class UCUserInputDG
    ''' <summary>
    ''' Snapshot of the list taken when it is loaded. Cancel and Reset rebuild rows from it, and
    ''' CreateNewItem reads its element type and sets it as the parent of each new row.
    ''' </summary>
    Private Property SourceClass As Object
    ''' <summary>
    ''' The list the grid shows and edits, the same reference the caller passed in. It is typed as
    ''' Object, so Add, Clear, Insert and Remove are bound late.
    ''' </summary>
    Private Property GridClass As Object
    Private Property Help As ClsOutput_Collection
    ''' <summary>
    ''' Set only by SaveButton_Click before the host window closes, so a caller can read it once the
    ''' window has closed.
    ''' </summary>
    Public Property Saved As Boolean
    ''' <summary>
    ''' True only while DataGridCell_PreviewKeyDown runs, so DataGridCell_Selected does not run a
    ''' toggle button's command when keyboard navigation selects it.
    ''' </summary>
    Private Property ButtonPressed As Boolean
    ''' <summary>
    ''' InitializeComponent must run before anything touches DGMain or the buttons, and UpdateDG
    ''' must set GridClass before SetupDataGrid builds columns from it. With showButtons True and
    ''' readOnlyForm False, Cancel and Save appear, and Help appears only if help items exist. With
    ''' readOnlyForm True, the row buttons hide, the grid is disabled and Save hides, while Cancel
    ''' still shows if showButtons is True.
    ''' </summary>
    Public Sub New(ByRef userInputClass As IUserInputs, Optional showButtons As Boolean = False, Optional showControls As Boolean = True, Optional readOnlyForm As Boolean = False)


        Me.Saved = False
        Me.ButtonPressed = False

        InitializeComponent()

        Me.Help = HelpBuilders.Help(userInputClass, 0, HorizontalAlignment.Center)

        Me.UpdateDG(userInputClass)
        Me.SetupDataGrid()

        If showButtons = True Then
            CancelButton.Visibility = Windows.Visibility.Visible
            If Me.Help.HasItems Then
                Me.HelpButton.Visibility = Windows.Visibility.Visible
            End If
        End If

        ' The row-editing buttons hide when the form is read-only or when controls are switched
        ' off.
        If readOnlyForm Or Not showControls Then
            ButtonsHide()
        End If

        If readOnlyForm Then
            DGMain.IsEnabled = False
        End If
        ' Save shows only when buttons were asked for and the form is editable.
        Me.SaveButton.Visibility = (showButtons And Not readOnlyForm).ToVisibility
    End Sub

    ''' <summary>
    ''' A null list is logged and leaves the current state unchanged. For a master user the Stop
    ''' statement first suspends execution. Parent properties are set and both validations run
    ''' before the snapshot is cloned.
    ''' </summary>
    Private Sub UpdateDG(ByRef userInputClass As IUserInputs)
        If userInputClass Is Nothing Then
            If Valretro_ApplicationInfo.IsValretroMasterUser Then
                Stop
            End If
            ValretroLogAppend("UpdateDataContext: Source is nothing", False)
            Exit Sub
        End If

        SetParentProperties(userInputClass)

        userInputClass.Validate()
        userInputClass.ValidateSubItems()

        ' The clone is the restore point for Cancel and Reset. GridClass stays the caller's own
        ' list, so edits are not copied back anywhere.
        Me.SourceClass = userInputClass.Clone()
        Me.GridClass = userInputClass

        Me.DGMain.DataContext = Me.GridClass
    End Sub
    ''' <summary>
    ''' Re-binds the grid to another list and, unlike the constructor, also sets ItemsSource.
    ''' Columns are not rebuilt, so they keep the entries of the list the control was built with.
    ''' Null input is ignored without logging.
    ''' </summary>
    Public Sub UpdateDataContext(ByRef userInputClass As IUserInputs)
        If userInputClass Is Nothing Then
            Exit Sub
        End If

        UpdateDG(userInputClass)
        Me.DGMain.ItemsSource = Me.GridClass
    End Sub
    ''' <summary>
    ''' Adds one column per non-null entry of a sample row. Each column gets a header style and a
    ''' cell style based on the grid's own styles, with the entry's tooltip and header colour
    ''' setters layered on. An entry whose UIType matches none of the cases gets no column. Finally
    ''' a row style is installed that hides rows.
    ''' </summary>
    Private Sub SetupDataGrid()
        If Me.GridClass Is Nothing Then Exit Sub

        ' Binding errors here are swallowed; columns are still built afterwards.
        Try
            Me.DGMain.DataContext = Me.GridClass
            Me.DGMain.ItemsSource = Me.GridClass
        Catch ex As Exception
        End Try

        ' GridClass must be an IList. Example: an empty list has Count 0, so CreateNewItem builds
        ' a validated row only to read its entries, and that row is never added to the grid.
        Dim item As IUserInput = If(DirectCast(Me.GridClass, IList).Count > 0, DirectCast(Me.GridClass, IList).Item(0), CreateNewItem())

        For Each input As IEntry In item.UserInput.Where(Function(x) x IsNot Nothing)

            ' BasedOn the grid's ColumnHeaderStyle, so the setters added next extend the shared
            ' header look instead of replacing it.
            Dim hs As New Style(GetType(Primitives.DataGridColumnHeader), Me.DGMain.ColumnHeaderStyle)
            hs.Setters.Add(input.ToolTipHeaderSetter)
            hs.Setters.Add(input.HeaderColorSetter)

            Dim ds As New Style(GetType(DataGridCell), Me.DGMain.CellStyle)
            ds.Setters.Add(input.ToolTipSetter)

            Select Case input.UIType
                ' Every numeric and string type shares one text column. Display and editing differ
                ' only through the entry's TextBlockStyle, TextBoxStyle and Binding.
                Case UITypes.Double, UITypes.DoubleU, UITypes.Single, UITypes.SingleU, UITypes.Scientific, UITypes.ScientificU, UITypes.Integer, UITypes.IntegerU, UITypes.String, UITypes.StringD, UITypes.StringDU, UITypes.StringI, UITypes.StringIU, UITypes.StringCenter
                    Dim dgColumn As New DataGridTextColumn With {
                    .Header = input.HeaderString,
                    .HeaderStyle = hs,
                    .CellStyle = ds,
                    .ElementStyle = input.TextBlockStyle,
                    .EditingElementStyle = input.TextBoxStyle,
                    .Binding = input.Binding
                }

                    Me.DGMain.Columns.Add(dgColumn)

                Case UITypes.DropDown

                    ' The items source binds to the path named by BindItemSource on the row the
                    ' combo box sits in, so each row can supply its own list of options.
                    Dim setter As New Setter With {
                    .Property = DataGridComboBoxColumn.ItemsSourceProperty,
                    .Value = New Binding(input.BindItemSource)
                }

                    Dim cmbxStyle As Style = WPF2.GetStyles(GetType(ComboBox), "UIComboBox", input)
                    cmbxStyle.Setters.Add(setter)

                    ' The same style serves both display and editing, and the selected value binds
                    ' through the entry's Binding.
                    Dim dgColumn As New DataGridComboBoxColumn With {
                    .Header = input.HeaderString,
                    .HeaderStyle = hs,
                    .ElementStyle = cmbxStyle,
                    .EditingElementStyle = cmbxStyle,
                    .CellStyle = ds,
                    .SelectedValueBinding = input.Binding
                }
                    Me.DGMain.Columns.Add(dgColumn)

                Case UITypes.CheckBox
                    Dim chkStyle As System.Windows.Style = WPF2.GetStyles(GetType(CheckBox), "UIDGCheckBox", input)

                    Dim checkBoxColumn As New DataGridCheckBoxColumn With {
                        .Header = input.HeaderString,
                        .HeaderStyle = hs,
                        .ElementStyle = chkStyle,
                        .EditingElementStyle = chkStyle,
                        .CellStyle = ds,
                        .Binding = input.Binding
                    }
                    ' Limits the box to checked and unchecked, with no null third state.
                    checkBoxColumn.IsThreeState = False

                    Me.DGMain.Columns.Add(checkBoxColumn)

                Case UITypes.Button
                    ' A template column needs a DataTemplate, so the toggle button is built with a
                    ' factory. Its Content binds to the Source path and its Command to the
                    ' PassingMethod path of the row.
                    Dim buttonFactory As New FrameworkElementFactory(GetType(System.Windows.Controls.Primitives.ToggleButton))
                    buttonFactory.SetBinding(ContentControl.ContentProperty, New System.Windows.Data.Binding(input.Source))
                    buttonFactory.SetBinding(System.Windows.Controls.Primitives.ButtonBase.CommandProperty, New System.Windows.Data.Binding(input.PassingMethod))

                    Dim buttonStyle As System.Windows.Style = WPF2.GetStyles(GetType(ToggleButton), "UIDGToggleButton", input)
                    buttonFactory.SetValue(FrameworkElement.StyleProperty, buttonStyle)

                    Dim cellTemplate As New DataTemplate With {.VisualTree = buttonFactory}

                    ' Add the button enabling to the cell style. 
                    ds.Setters.Add(input.EnabledSetter)

                    Dim dgColumn As New DataGridTemplateColumn With {
                        .Header = input.HeaderString,
                        .HeaderStyle = hs,
                        .CellStyle = ds,
                        .CellTemplate = cellTemplate
                    }

                    Me.DGMain.Columns.Add(dgColumn)

            End Select
        Next
        ' Rows whose IsRowVisible is False collapse but stay in the list, so item counts and
        ' indexes used elsewhere still include them. The style has no BasedOn, so it replaces any
        ' RowStyle already set.
        Dim rowStyle As New Style(GetType(DataGridRow))
        Dim rowTrigger As New System.Windows.DataTrigger
        rowTrigger.Binding = New Binding("IsRowVisible")
        rowTrigger.Value = False
        Dim render As New Setter
        render.Property = UIElement.VisibilityProperty
        render.Value = Visibility.Collapsed
        rowTrigger.Setters.Add(render)
        rowStyle.Triggers.Add(rowTrigger)
        Me.DGMain.RowStyle = rowStyle
    End Sub

    ''' <summary>
    ''' Leaves Reset as the only visible row button.
    ''' </summary>
    Public Sub ButtonsShowMin()
        Me.ButtonsHide()
        ResetButton.Visibility = Visibility.Visible
    End Sub
    ''' <summary>
    ''' Collapses the six row-editing buttons; Save, Cancel and Help are not touched.
    ''' </summary>
    Public Sub ButtonsHide()
        AddButton.Visibility = Visibility.Collapsed
        DeleteButton.Visibility = Visibility.Collapsed
        CopyButton.Visibility = Visibility.Collapsed
        InsertButton.Visibility = Visibility.Collapsed
        EraseButton.Visibility = Visibility.Collapsed
        ResetButton.Visibility = Visibility.Collapsed
    End Sub
    ''' <summary>
    ''' Edits already live in the caller's list, so saving only sets the flag and closes the hosting
    ''' window.
    ''' </summary>
    Private Sub SaveButton_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Me.Saved = True
        Dim window__1 As Window = Window.GetWindow(Me)
        window__1.Close()

    End Sub
    Private Sub HelpButton_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        WPFOutput.ViewHelp("Help", Me.Help)
    End Sub
    ''' <summary>
    ''' Restores the original rows before closing; Saved stays False.
    ''' </summary>
    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Me.Cancel()
        Dim window__1 As Window = Window.GetWindow(Me)
        window__1.Close()
    End Sub
    ''' <summary>
    ''' Rebuilds GridClass from the snapshot without asking, and does not validate afterwards.
    ''' Validation is switched off while rows are re-added, then set back to its earlier value
    ''' rather than to True, so a caller's own setting survives. GridClass must implement
    ''' IValidation.
    ''' </summary>
    Public Sub Cancel()
        Me.GridClass.Clear()
        Dim validationClass As IValidation = Me.GridClass
        Dim disableValidation As Boolean = validationClass.DisableValidation
        validationClass.DisableValidation = True
        ' Each row is deep cloned so the snapshot stays unchanged and can serve another Cancel or
        ' Reset.
        For Each itemRow In DirectCast(Me.SourceClass, IList)
            Me.GridClass.Add(Extensions.DeepCloneObject(itemRow))
        Next
        validationClass.DisableValidation = disableValidation
    End Sub
    ''' <summary>
    ''' UpdateLayout first, so rows just added have containers before selection. A row past the end
    ''' is clamped to the last one: with 5 items, row 7 becomes 4. On an empty grid the index
    ''' becomes -1, and that failure, like a bad column, is swallowed. Edit mode then starts on the
    ''' chosen cell.
    ''' </summary>
    Private Sub SelectRowColumn(_row As Integer, _column As Integer)
        Try
            Me.DGMain.UpdateLayout()
            If Not _row < DGMain.Items.Count Then
                _row = DGMain.Items.Count - 1
            End If
            Me.DGMain.SelectedIndex = _row
            ' Select a cell
            Me.DGMain.CurrentCell = New DataGridCellInfo(Me.DGMain.Items(_row), Me.DGMain.Columns(_column))

            ' Enter edit mode
            Me.DGMain.BeginEdit()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Appends a new row and starts editing its first column, using the count taken after the add.
    ''' </summary>
    Private Sub Rows_Add(sender As Object, e As RoutedEventArgs)
        Me.GridClass.Add(Me.CreateNewItem)
        SelectRowColumn(DGMain.Items.Count - 1, 0)
    End Sub
    ''' <summary>
    ''' Without a valid selection the new row is appended. Otherwise it goes in at the selected
    ''' index, and the grid keeps the old row selected at an index one higher, so SelectedIndex - 1
    ''' points at the new row. Example: with row 2 selected, the new row goes in at 2, the old row
    ''' moves to 3, and editing starts at 2.
    ''' </summary>
    Private Sub Rows_Insert(sender As Object, e As RoutedEventArgs)
        If Me.DGMain.SelectedIndex < 0 OrElse Me.DGMain.SelectedIndex > Me.GridClass.Count - 1 Then
            'See if student selects valid row or is Master.  Add after last row if not...
            Me.Rows_Add(sender, e)
        Else
            Me.GridClass.Insert(Me.DGMain.SelectedIndex, Me.CreateNewItem)
            SelectRowColumn(DGMain.SelectedIndex - 1, 0)
        End If
    End Sub
    ''' <summary>
    ''' Asks for a selection and a confirmation before removing rows. Afterwards ItemRequiredCheck
    ''' may add a blank row back, and the first row is selected if any remain.
    ''' </summary>
    Private Sub Rows_Delete(sender As Object, e As RoutedEventArgs)

        If Me.DGMain.SelectedItems.Count = 0 Then
            ValretroBox.Show("You must select row(s) of data to Delete", "Delete: Select Row(s) First", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
            Exit Sub
        End If

        If ValretroBox.Show("Delete the selected row(s) of data?", "Delete Selected Row(s)?", MessageBoxButton.YesNo, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel") = MessageBoxResult.Yes Then
            ' Copied first, because removing rows changes SelectedItems while it would be
            ' enumerated.
            Dim items As New List(Of Object)(Me.DGMain.SelectedItems)
            For Each item In items
                Me.GridClass.Remove(item)
            Next

            Me.ItemRequiredCheck()
            If DGMain.Items.Count > 0 Then
                SelectRowColumn(0, 0)
            End If

        End If
    End Sub
    ''' <summary>
    ''' Appends deep clones of the selected rows at the end. The count taken before adding is the
    ''' index of the first copy: with 3 rows and 2 copied, the copies land at 3 and 4, and editing
    ''' starts at row 3.
    ''' </summary>
    Private Sub Rows_Copy(sender As Object, e As RoutedEventArgs)

        If Me.DGMain.SelectedItems.Count = 0 Then
            ValretroBox.Show("You must select row(s) of data to Copy", "Copy: Select Row(s) First", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
            Exit Sub
        End If

        Dim rowCount As Integer = Me.DGMain.Items.Count

        For Each item In Me.DGMain.SelectedItems
            Dim newItem As Object = Extensions.DeepCloneObject(item)
            Me.GridClass.Add(newItem)
        Next

        SelectRowColumn(rowCount, 0)
    End Sub
    ''' <summary>
    ''' Does nothing on an empty grid. Otherwise, after confirmation, it clears every row and then
    ''' applies the one-row rule.
    ''' </summary>
    Private Sub Rows_Erase(sender As Object, e As RoutedEventArgs)

        If Me.DGMain.Items.Count = 0 Then Exit Sub

        If ValretroBox.Show("Delete all rows, items, and data from grid?", "Delete All Rows?", MessageBoxButton.YesNo, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel") = MessageBoxResult.Yes Then
            Me.GridClass.Clear()
            Me.ItemRequiredCheck()
        End If

    End Sub
    ''' <summary>
    ''' When the list implements IItem0Required with OneItemRequired True and is empty, one new row
    ''' is added through Rows_Add, which also selects it. Delete and Erase therefore never leave
    ''' such a list empty.
    ''' </summary>
    Private Sub ItemRequiredCheck()
        If TypeOf Me.GridClass Is IItem0Required AndAlso CType(Me.GridClass, IItem0Required).OneItemRequired Then
            If CType(Me.GridClass, ICollection).Count = 0 Then
                Me.Rows_Add(Nothing, Nothing)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Works like Cancel but asks first, keeps validation on while re-adding, validates the whole
    ''' list afterwards and selects the first cell.
    ''' </summary>
    Private Sub Rows_Reset(sender As Object, e As RoutedEventArgs)

        If ValretroBox.Show("Erase all changes and reset to the original values?", "Reset to Original Values?", MessageBoxButton.YesNo, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel") <> MessageBoxResult.Yes Then Exit Sub

        Me.GridClass.Clear()
        For Each itemRow In DirectCast(Me.SourceClass, IList)
            Me.GridClass.Add(Extensions.DeepCloneObject(itemRow))
        Next
        CType(Me.GridClass, IValidation).Validate()
        SelectRowColumn(0, 0)
    End Sub
    ''' <summary>
    ''' For a list implementing IEnumerable(Of T), AsQueryable().ElementType is T. T needs a
    ''' parameterless constructor and must implement IParent and IValidation. The new row's parent
    ''' is the snapshot list, not GridClass.
    ''' </summary>
    Private Function CreateNewItem() As Object
        Dim sourceList As IList = Me.SourceClass
        Dim itemType As Type = (sourceList.AsQueryable).ElementType
        Dim newItem As Object = Activator.CreateInstance(itemType)
        DirectCast(newItem, IParent).Parent = Me.SourceClass
        CType(newItem, IValidation).Validate()

        Return newItem
    End Function
    ''' <summary>
    ''' Selects the first row, then sends a Tab keystroke through Windows Forms SendKeys so keyboard
    ''' focus moves into the cells. Any failure is ignored.
    ''' </summary>
    Private Sub DGMain_loaded(sender As Object, e As RoutedEventArgs) Handles DGMain.Loaded
        If DGMain.HasItems Then
            DGMain.SelectedIndex = 0
            Try
                System.Windows.Forms.SendKeys.SendWait("{TAB}")
            Catch ex As Exception
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Commits the pending row edit, then any remaining edit, then cancels what is left, so values
    ''' typed into a cell reach the bound row before the grid goes away.
    ''' </summary>
    Private Sub DGMain_Unloaded(sender As Object, e As RoutedEventArgs) Handles DGMain.Unloaded
        ValretroLogAppend(String.Format("DG Unloaded: {0}", Me.SourceClass.GetType), False)
        DGMain.CommitEdit(DataGridEditingUnit.Row, True)
        DGMain.CommitEdit()
        DGMain.CancelEdit()
    End Sub
    ''' <summary>
    ''' Runs the same commit sequence when the control itself unloads, which may follow the grid's
    ''' own handler.
    ''' </summary>
    Private Sub UCUserInputDG_Unloaded(sender As Object, e As RoutedEventArgs) Handles Me.Unloaded
        ValretroLogAppend(String.Format("UCUIDG Unloaded: {0}", Me.SourceClass.GetType), False)
        DGMain.CommitEdit(DataGridEditingUnit.Row, True)
        DGMain.CommitEdit()
        DGMain.CancelEdit()
    End Sub
    ''' <summary>
    ''' When the Selected event comes from inside a cell rather than the cell itself, selection
    ''' drops to the current row only. A toggle button selected by mouse has its command run with
    ''' True, which ButtonPressed blocks during keyboard handling.
    ''' </summary>
    Private Sub DataGridCell_Selected(sender As Object, e As RoutedEventArgs)
        If sender.GetType() Is GetType(DataGridCell) AndAlso e.OriginalSource.GetType() IsNot GetType(DataGridCell) Then
            DGMain.SelectedItems.Clear()
            DGMain.SelectedItems.Add(DGMain.CurrentItem)
        End If

        Dim focusedElement As UIElement = TryCast(Keyboard.FocusedElement, UIElement)
        If focusedElement Is Nothing Then Exit Sub

        If e.OriginalSource.GetType() Is GetType(Primitives.ToggleButton) AndAlso Not Me.ButtonPressed Then
            Dim button As Primitives.ToggleButton = e.OriginalSource
            button.Command.Execute(True)
        End If
    End Sub
    ''' <summary>
    ''' Catches the grid's built-in Delete command before it runs. If the user does not answer Yes,
    ''' the event is marked handled with CanExecute left False, so the rows stay.
    ''' </summary>
    Private Sub Grid_PreviewCanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        Try
            If e.Command Is DataGrid.DeleteCommand AndAlso ValretroBox.Show("Delete the selected row(s) of data?", "Delete Selected Row(s)?", MessageBoxButton.YesNo, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel") <> MessageBoxResult.Yes Then
                e.Handled = True
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Passes the key to SaveButtonHelper first, then replaces the grid's own navigation. Arrows,
    ''' Enter and Tab move focus and usually start editing the new cell; setting Handled back to
    ''' False lets the grid process the key as well.
    ''' </summary>
    Private Sub DataGridCell_PreviewKeyDown(sender As Object, e As KeyEventArgs)

        SaveButtonHelper.SaveOverRide_PreviewKeyDown(sender, e)

        Dim focusedElement As UIElement = TryCast(Keyboard.FocusedElement, UIElement)
        If focusedElement Is Nothing Then Exit Sub

        Dim elementType = e.OriginalSource.GetType()

        ' For a cell, its content decides: a TextBlock when not editing, a TextBox or ComboBox
        ' when editing.
        If elementType Is GetType(DataGridCell) Then
            Dim dataGridCell As DataGridCell = e.OriginalSource
            elementType = dataGridCell.Content.GetType()
        End If

        Me.ButtonPressed = True

        Select Case e.Key
            ' Focus moves down before the type check. Text, check box and combo box cells then
            ' start editing; ContentPresenter and ToggleButton stay handled without editing; any
            ' other type is passed on to the grid too.
            Case Key.Down
                e.Handled = True
                focusedElement.MoveFocus(New TraversalRequest(FocusNavigationDirection.Down))
                Select Case elementType
                    Case GetType(TextBlock), GetType(TextBox), GetType(CheckBox), GetType(ComboBox)
                        Me.DGMain.BeginEdit()
                    Case GetType(ComboBox)
                    Case GetType(ContentPresenter)
                    Case GetType(ToggleButton)

                    Case Else
                        e.Handled = False
                End Select
            ' Same as Down, except that every type other than text, check box and combo box is
            ' passed on to the grid.
            Case Key.Up
                '#Go up a row
                e.Handled = True
                focusedElement.MoveFocus(New TraversalRequest(FocusNavigationDirection.Up))
                Select Case elementType
                    Case GetType(TextBlock), GetType(TextBox), GetType(CheckBox), GetType(ComboBox)
                        Me.DGMain.BeginEdit()
                    Case Else
                        e.Handled = False
                End Select
            ' Inside a TextBox the key stays unhandled, so the caret moves within the text. Every
            ' other type moves focus right and starts editing there.
            Case Key.Right
                e.Handled = True
                Select Case elementType
                    Case GetType(TextBox)
                        e.Handled = False
                    Case GetType(ComboBox)
                        focusedElement.MoveFocus(New TraversalRequest(FocusNavigationDirection.Right))
                        Me.DGMain.BeginEdit()
                    Case GetType(TextBlock), GetType(CheckBox), GetType(ContentPresenter)
                        focusedElement.MoveFocus(New TraversalRequest(FocusNavigationDirection.Right))
                        Me.DGMain.BeginEdit()
                    Case GetType(ToggleButton)
                        focusedElement.MoveFocus(New TraversalRequest(FocusNavigationDirection.Right))
                        Me.DGMain.BeginEdit()
                    Case Else
                        focusedElement.MoveFocus(New TraversalRequest(FocusNavigationDirection.Right))
                        Me.DGMain.BeginEdit()
                End Select
            ' Mirrors Right: a TextBox keeps the key for caret movement, and all else moves focus
            ' left and edits.
            Case Key.Left
                e.Handled = True
                Select Case elementType
                    Case GetType(TextBox)
                        e.Handled = False
                    Case GetType(ComboBox)
                        focusedElement.MoveFocus(New TraversalRequest(FocusNavigationDirection.Left))
                        Me.DGMain.BeginEdit()
                    Case GetType(TextBlock), GetType(CheckBox), GetType(ContentPresenter)
                        focusedElement.MoveFocus(New TraversalRequest(FocusNavigationDirection.Left))
                        Me.DGMain.BeginEdit()
                    Case GetType(ToggleButton)
                        focusedElement.MoveFocus(New TraversalRequest(FocusNavigationDirection.Left))
                        Me.DGMain.BeginEdit()
                    Case Else
                        focusedElement.MoveFocus(New TraversalRequest(FocusNavigationDirection.Left))
                        Me.DGMain.BeginEdit()
                End Select
            ' Enter behaves like Down, moving to the cell below instead of using the grid's
            ' default Enter handling.
            Case Key.Enter
                e.Handled = True
                focusedElement.MoveFocus(New TraversalRequest(FocusNavigationDirection.Down))
                Select Case elementType
                    Case GetType(TextBlock), GetType(TextBox), GetType(CheckBox), GetType(ComboBox)
                        Me.DGMain.BeginEdit()
                    Case GetType(ComboBox)
                    Case GetType(ContentPresenter)
                    Case GetType(ToggleButton)

                    Case Else
                        e.Handled = False
                End Select

            ' Space stays with text and check box elements so it types or toggles normally. A
            ' ContentPresenter comes from a cell's content, so the source is cast to that cell and
            ' selected. A combo box opens its list and begins editing, and on a list item a sent
            ' Enter accepts it.
            Case Key.Space
                Select Case elementType
                    Case GetType(TextBlock), GetType(TextBox), GetType(CheckBox)
                        e.Handled = False
                    Case GetType(ContentPresenter)
                        Dim cell As DataGridCell = e.OriginalSource
                        cell.IsSelected = True
                        e.Handled = True
                    Case GetType(ComboBox)
                        e.Handled = True
                        Dim combobox As ComboBox
                        If e.OriginalSource.GetType = GetType(DataGridCell) Then
                            'See if a DataGridCell was passed in from a spacebar/keypressdown
                            Dim cell As DataGridCell = e.OriginalSource
                            combobox = cell.Content
                        Else
                            combobox = DirectCast(e.OriginalSource, ComboBox)
                        End If
                        combobox.IsDropDownOpen = True
                        Me.DGMain.BeginEdit()
                    Case GetType(ComboBoxItem)
                        e.Handled = True
                        System.Windows.Forms.SendKeys.SendWait("{ENTER}")
                    Case Else
                        e.Handled = False
                End Select
            ' The modifier test is exact, so Shift+Tab moves left while Ctrl+Shift+Tab moves
            ' right.
            Case Key.Tab
                e.Handled = True
                If e.KeyboardDevice.Modifiers = ModifierKeys.Shift Then
                    focusedElement.MoveFocus(New TraversalRequest(FocusNavigationDirection.Left))
                Else
                    focusedElement.MoveFocus(New TraversalRequest(FocusNavigationDirection.Right))
                End If
                Me.DGMain.BeginEdit()
            Case Key.OemBackTab
                e.Handled = True
                focusedElement.MoveFocus(New TraversalRequest(FocusNavigationDirection.Left))
                Me.DGMain.BeginEdit()
            Case Else
                e.Handled = False
        End Select
        ' Cleared only after the key has been handled, matching the set above.
        Me.ButtonPressed = False
    End Sub
    ''' <summary>
    ''' A single click on a cell that shows a TextBlock focuses it and starts editing at once. Other
    ''' contents get the grid's default click handling.
    ''' </summary>
    Private Sub DataGridCell_PreviewMouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs)
        Dim cell As DataGridCell = TryCast(sender, DataGridCell)
        Dim element = cell.Content
        Dim elementType = element.GetType
        Select Case elementType
            Case GetType(TextBlock)
                If Not cell.IsFocused Then cell.Focus()
                Me.DGMain.BeginEdit()
            Case Else
        End Select
    End Sub
End Class

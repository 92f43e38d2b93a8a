Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.ComponentModel
Imports System.Globalization
Imports MathNet.Numerics
Imports devDept.CustomDrawing
Imports MigraDoc.DocumentObjectModel.Fields
Imports DataFormats = System.Windows.DataFormats
Imports ZalsaDex.PublicConst

Public Class UCUserInput

    Private ReadOnly Property VisibleCol0 As Boolean
    Private ReadOnly Property VisibleCol1 As Boolean
    Private ReadOnly Property VisibleCol2 As Boolean

    Public Sub New(ByRef userInputClass As IUserInput, Optional DescCol0 As String = "Parameters", Optional DescCol1 As String = "Description", Optional DescCol2 As String = "Value", Optional DescCol3 As String = "Units", Optional _VisibleCol0 As Boolean = True, Optional _VisibleCol1 As Boolean = True, Optional _VisibleCol2 As Boolean = True, Optional _VisibleCol3 As Boolean = True, Optional Col2MinWidth As Integer = 10)
        Me.InitializeComponent()
        ' Me. reaches the read-only property's backing field; without it the parameter, which has
        ' the same name, would be assigned to itself.
        Me._VisibleCol0 = _VisibleCol0
        Me._VisibleCol1 = _VisibleCol1
        Me._VisibleCol2 = _VisibleCol2
        TBDescCol0.Text = If(_VisibleCol0, DescCol0, "")
        TBDescCol1.Text = If(_VisibleCol1, DescCol1, "")
        TBDescCol2.Text = If(_VisibleCol2, DescCol2, "")
        TBDescCol3.Text = If(_VisibleCol3, DescCol3, "")
        ' A hidden column keeps its slot at zero width, so cells can still be placed by fixed
        ' column indexes 0 to 3.
        ColumnVisibility(0, _VisibleCol0, GridLength.Auto) 'SET COL 0 VISIBILITY AND SET CURRENT COLUMN WIDTH TO AUTO
        ' The description column takes whatever width the Auto columns leave over.
        ColumnVisibility(1, _VisibleCol1, New GridLength(1, GridUnitType.Star))
        ColumnVisibility(2, _VisibleCol2, GridLength.Auto)
        ColumnVisibility(3, _VisibleCol3, GridLength.Auto)
        ColumnValue.MinWidth = Col2MinWidth
        ' With no input class the panel shows only the column headers and has no DataContext.
        If userInputClass IsNot Nothing Then
            Me.DataContext = userInputClass
            SetupGrid(userInputClass)
            ' Validate runs last, once every entry's controls exist and are bound through the
            ' DataContext.
            userInputClass.Validate()
        End If
        SaveButtonHelper.AddSaveOverRide(Me)
    End Sub

    Private Sub SetupGrid(ByRef userInputClass As IUserInput)
        If userInputClass.UserInput Is Nothing Then Return
        ' Nothing entries are skipped before a row is added, so they take up no row.
        For Each UserInputEntry As IEntry In userInputClass.UserInput.Where(Function(x) x IsNot Nothing) 'validate entry variable is not nothing

            ' The count is read before the row is added, so it is the new row's index; with 3 rows
            ' already defined, this entry goes in row 3.
            Dim RowIndex As Integer = GridMain.RowDefinitions.Count
            'ADD NEW ROW
            Dim style As New Style(GetType(RowDefinition))
            ' Each row needs its own Style because the visibility setter comes from its own entry.
            style.Setters.Add(UserInputEntry.RowVisibilitySetter) 'get the BINDING text on the IF tag to hide or show field
            Dim rowDef As New RowDefinition With {.Style = style}
            GridMain.RowDefinitions.Add(rowDef)

            'adding all the controls we are going to need, 1st is header
            If VisibleCol0 AndAlso Not UserInputEntry.UIType.In(UITypes.Title, UITypes.Description) Then 'ADD LABEL TO COLUMN 0
                ' A non-blank binding path gives a label bound to that path; otherwise the fixed
                ' header text is used.
                If ValretroFunctions.IsNotBlank(UserInputEntry.BindHeaderText) Then
                    WPF2.AddTextBlockDynamicToCell(GridMain, UserInputEntry.Header, UserInputEntry.BindHeaderText, RowIndex, 0, True, UserInputEntry.Col0Color)
                Else
                    WPF2.AddTextBlockToCell(GridMain, UserInputEntry.Header, RowIndex, 0, True, UserInputEntry.Col0Color)
                End If
            End If

            If VisibleCol1 AndAlso Not UserInputEntry.UIType.In(UITypes.Title, UITypes.Description) Then  'ADD DESCRIPTION TO COLUMN 1
                If ValretroFunctions.IsNotBlank(UserInputEntry.BindDescription) Then
                    WPF2.AddTextBlockDynamicToCell(GridMain, UserInputEntry.Description, UserInputEntry.BindDescription, RowIndex, 1, True, UserInputEntry.Col1Color)
                Else
                    WPF2.AddTextBlockToCell(GridMain, UserInputEntry.Description, RowIndex, 1, True, UserInputEntry.Col1Color)
                End If
            End If


            If VisibleCol2 Then 'ADD INPUT CONTROL TO COLUMN 2
                Select Case UserInputEntry.UIType
                    Case UITypes.String, UITypes.StringD, UITypes.StringDU, UITypes.StringI, UITypes.StringIU, UITypes.Scientific, UITypes.ScientificU, UITypes.Integer, UITypes.IntegerU, UITypes.Single, UITypes.SingleU, UITypes.Double, UITypes.DoubleU
                        WPF2.AddTextBoxToCell(GridMain, UserInputEntry, RowIndex, 2, True)
                    Case UITypes.DropDown
                        WPF2.AddComboToCell(GridMain, UserInputEntry, RowIndex, 2, True)
                    Case UITypes.CheckBox
                        WPF2.AddCheckToCell(GridMain, UserInputEntry, RowIndex, 2, True)
                    Case UITypes.Button
                        WPF2.AddButtonToCell(GridMain, UserInputEntry, RowIndex, 2, True)
                    ' Title and Description rows get no label or description cells and are placed
                    ' from column 0 instead of column 2.
                    Case UITypes.Title
                        WPF2.AddTitleToCell(GridMain, UserInputEntry, RowIndex, 0)
                    Case UITypes.Description
                        WPF2.AddDescriptionToCell(GridMain, UserInputEntry, RowIndex, 0)
                End Select

            End If

            'ADD UNITS TO COLUMN 3
            If VisibleCol2 AndAlso UserInputEntry.UIType.NotIn(UITypes.DropDown, UITypes.Button, UITypes.Description, UITypes.Title, UITypes.CheckBox) Then
                ' Units are shown only for text-entry types; drop-downs, checkboxes, buttons,
                ' titles and descriptions get none.
                WPF2.AddTextBlockToCell(GridMain, UserInputEntry.CurrentUnit, RowIndex, 3, True, UserInputEntry.Col3Color)
            End If

        Next

        'Add a spare row at the end for stretching
        Dim rowDef2 = New RowDefinition With {.Height = New GridLength(1, GridUnitType.Star)}
        ' The star row takes the spare height, so the entry rows keep their size at the top.
        GridMain.RowDefinitions.Add(rowDef2)

    End Sub

    Private Sub ColumnVisibility(ColIndex As Integer, IsVisible As Boolean, DefaultWidth As GridLength)
        ' Width 0 hides the column while keeping the indexes of the other columns fixed.
        GridMain.ColumnDefinitions(ColIndex).Width = If(IsVisible, DefaultWidth, New GridLength(0)) 'SET COLUMN VISIBILITY AND SET CURRENT COLUMN WIDTH
    End Sub


End Class

''' <summary>
''' Takes column definitions and creates a sorting method for it
''' </summary>
Public Module sorting
    Public Sub SortDataGrid(dataGrid As DataGrid, Optional columnIndex As Integer = 0, Optional sortDirection As ListSortDirection = ListSortDirection.Ascending)

        ' An index outside the column range throws here, before any sort state is changed.
        Dim column = dataGrid.Columns(columnIndex)

        ' Clear current sort descriptions
        dataGrid.Items.SortDescriptions.Clear()

        ' Add the new sort description
        dataGrid.Items.SortDescriptions.Add(New SortDescription(column.SortMemberPath, sortDirection))

        ' Reset the sort direction indicators
        For Each col In dataGrid.Columns
            ' Every column is cleared so that only the sorted column shows an arrow.
            col.SortDirection = Nothing
        Next
        ' Set the sort direction indicator on the clicked column
        column.SortDirection = sortDirection

        ' Refresh the items to re-apply sorting
        dataGrid.Items.Refresh()


    End Sub

End Module

''' <summary>
''' Determines if a DataGridCell is in an EditMode or EditItem state
''' </summary>
Public Class RowHeaderConverter
    Implements System.Windows.Data.IMultiValueConverter

    Public Function Convert(values() As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IMultiValueConverter.Convert
        'The cell determines if it is in EditMode by checking the EditItem property of the DataGrid.  
        'We'll check the DataGrid's EditItem property in the converter to see if the cell belongs to the
        'row that is being edited.  If so, the RowHeaderControl should also be in "edit" mode. 
        Dim dataGridCell As System.Windows.Controls.DataGridCellInfo
        Dim editItem As Object

        ' The second value can be something other than cell info while the bindings are still
        ' resolving, so the row is treated as not being edited.
        If values(1).[GetType]() IsNot GetType(System.Windows.Controls.DataGridCellInfo) Then
            Return False
        End If

        ' When selecting a new cell, WPF will sometimes call the converter when the
        ' first value has been updated but not the 2nd (and vice versa).
        ' We see this as a call with the 1st value containing the current cell info
        ' but the 2nd value containing the value from the previous cell (or vice versa).
        ' We don't want to flag this case as a match.
        ' Later when the second value is updated, another call is made to the converter with
        ' correct values in both params and we are never called again for that row.
        ' We need to return true so that the row is in the correct state.
        editItem = values(0)
        dataGridCell = CType(values(1), DataGridCellInfo)
        ' This is a reference comparison, so an item that is equal but a different instance does
        ' not count as the edit item.
        Return editItem Is dataGridCell.Item
    End Function

    Public Function ConvertBack(value As Object, targetTypes() As Type, parameter As Object, culture As CultureInfo) As Object() Implements IMultiValueConverter.ConvertBack
        Return System.Windows.Data.Binding.DoNothing
    End Function

End Class

Public Module UIDG
    Public Function BuildDG(ByRef userInputsClass As IUserInputs, ByRef direct As Object, Optional wpfGrid As Grid = Nothing, Optional showButtons As Boolean = False, Optional showControls As Boolean = True) As UCUserInputDG
        ' The caller gets the same instance back through direct as an untyped reference.
        direct = userInputsClass
        Return BuildDG(userInputsClass, wpfGrid, showButtons, showControls)
    End Function

    Public Function BuildDG(ByRef userInputsClass As IUserInputs, Optional wpfGrid As Grid = Nothing, Optional showButtons As Boolean = False, Optional showControls As Boolean = True) As UCUserInputDG
        Dim UCUserInputDG As New UCUserInputDG(userInputsClass, showButtons, showControls, False)
        ' Without a grid the control is only returned, and the caller has to place it.
        If wpfGrid IsNot Nothing Then wpfGrid.Children.Add(UCUserInputDG)
        Return UCUserInputDG
    End Function

End Module

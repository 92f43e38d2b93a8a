Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls

Partial Public Class UCStructureUserInputAndDG
    ''' <summary>
    ''' Both child controls are read-only auto-properties, set only by the constructor through their
    ''' generated backing fields.
    ''' </summary>
    Private ReadOnly Property UCUserInputsDG As UCUserInputDG
    Private ReadOnly Property UCUserInputs As UCUserInput
    ''' <summary>
    ''' These hold the references passed to the constructor, which are then handed to the two child
    ''' controls.
    ''' </summary>
    Private Property UserInput As IUserInput
    Private Property UserInputDG As IUserInputs

    ''' <summary>
    ''' The single input goes to the form control and the input collection goes to the grid control.
    ''' By default the first three columns are shown and the units column is hidden.
    ''' </summary>
    Public Sub New(ByRef _userInput As IUserInput, ByRef _userInputDG As IUserInputs, Optional ShowControls As Boolean = True, Optional DescCol0 As String = "Parameters", Optional DescCol1 As String = "Description", Optional DescCol2 As String = "Value", Optional DescCol3 As String = "Units", Optional VisibleCol0 As Boolean = True, Optional VisibleCol1 As Boolean = True, Optional VisibleCol2 As Boolean = True, Optional VisibleCol3 As Boolean = False)
        InitializeComponent()
        UserInputDG = _userInputDG
        UserInput = _userInput
        Me._UCUserInputsDG = New UCUserInputDG(UserInputDG, False, ShowControls, False)
        Me._UCUserInputs = New UCUserInput(UserInput, DescCol0, DescCol1, DescCol2, DescCol3, VisibleCol0, VisibleCol1, VisibleCol2, VisibleCol3, 10)
        ' Rows 1 and 3 follow the XAML layout; row 3 is the star row, so the table gets the
        ' leftover height.
        Grid.SetRow(UCUserInputs, 1)
        Grid.SetColumn(UCUserInputs, 0)
        Me.GridUC.Children.Add(UCUserInputs)
        Grid.SetRow(UCUserInputsDG, 3)
        ' Both controls sit in column 0, so the form is stacked above the table.
        Grid.SetColumn(UCUserInputsDG, 0)
        Me.GridUC.Children.Add(UCUserInputsDG)
    End Sub
End Class

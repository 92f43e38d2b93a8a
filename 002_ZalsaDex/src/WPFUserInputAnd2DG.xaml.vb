' Modal window that stacks one UCUserInput form above two UCUserInputDG tables, each bound to the
' objects passed in. The constructor puts them in rows 1, 3 and 4 of GridUC, sizes the window and
' blocks in ShowDialog. Afterwards it records in the shared Saved flag whether either table was
' saved. Edit builds the window and returns that shared flag, or False after reporting an
' exception.
Imports System.Windows
Imports System.Windows.Controls

Public Class WPFUserInputAnd2DG

    Private ReadOnly Property UserInputsDG As UCUserInputDG
    Private ReadOnly Property UserInputsDG1 As UCUserInputDG
    Private ReadOnly Property UserInputs As UCUserInput
    ''' <summary>
    ''' Shared across instances, so it holds the outcome of whichever window last finished its
    ''' constructor. Edit reads it right after the constructor returns.
    ''' </summary>
    Public Shared Property Saved As Boolean

    Public Sub New(
                   ByRef userInputClass As IUserInput,
                   ByRef userInputDGClass As IUserInputs,
                   ByRef userInputDGClass1 As IUserInputs,
                   ByVal windowTitle As String,
                   MinWidth As Double,
                   MinHeight As Double,
                   ShowButtons As Boolean,
                   ShowControls As Boolean,
                   Optional ByVal DescCol0 As String = "Parameters",
                   Optional ByVal DescCol1 As String = "Description",
                   Optional ByVal DescCol2 As String = "Value",
                   Optional ByVal DescCol3 As String = "Units",
                   Optional ByVal VisibleCol0 As Boolean = True,
                   Optional ByVal VisibleCol1 As Boolean = True,
                   Optional ByVal VisibleCol2 As Boolean = True,
                   Optional ByVal VisibleCol3 As Boolean = True
                   )
        InitializeComponent()
        ' Both tables get the same ShowButtons and ShowControls values, and neither is read-only
        ' (last argument False).
        _UserInputsDG = New UCUserInputDG(userInputDGClass, ShowButtons, ShowControls, False)
        _UserInputsDG1 = New UCUserInputDG(userInputDGClass1, ShowButtons, ShowControls, False)
        ' The tenth argument is fixed at 10, the position where WPFUserInput passes its
        ' Col2MinWidth.
        _UserInputs = New UCUserInput(userInputClass, DescCol0, DescCol1, DescCol2, DescCol3, VisibleCol0, VisibleCol1, VisibleCol2, VisibleCol3, 10)

        Grid.SetRow(Me.UserInputs, 1)
        Grid.SetColumn(Me.UserInputs, 0)
        Me.GridUC.Children.Add(Me.UserInputs)


        ' Nothing is placed in rows 0 and 2 here. The three controls fill rows 1, 3 and 4 of
        ' column 0.
        Grid.SetRow(Me.UserInputsDG, 3)
        Grid.SetColumn(Me.UserInputsDG, 0)
        Me.GridUC.Children.Add(Me.UserInputsDG)


        Grid.SetRow(Me.UserInputsDG1, 4)
        Grid.SetColumn(Me.UserInputsDG1, 0)
        Me.GridUC.Children.Add(Me.UserInputsDG1)


        Title = windowTitle
        Me.MinHeight = MinHeight
        Me.MinWidth = MinWidth
        ' The height is capped at 850, while the starting size equals the minimums. In WPF,
        ' MinHeight takes precedence, so a MinHeight above 850 still wins over this cap.
        Me.MaxHeight = 850
        Me.Height = MinHeight
        Me.Width = MinWidth
        ' ShowDialog blocks until the window closes, so the flag below reflects the two tables'
        ' final state. The form's own state plays no part in it.
        Me.ShowDialog()
        ' Each table's own Save button closes the window, so either one counts as saved.
        Saved = UserInputsDG.Saved OrElse UserInputsDG1.Saved
    End Sub

    Public Shared Function Edit(
                               ByRef userInputClass As IUserInput,
                               ByRef userInputDGClass As IUserInputs,
                               ByRef userInputDGClass1 As IUserInputs,
                               ByVal windowTitle As String,
                               Optional ByVal minWidth As Double = 500,
                               Optional ByVal minHeight As Double = 450,
                               Optional ByVal ShowControls As Boolean = True,
                               Optional ByVal DescCol0 As String = "Parameters",
                               Optional ByVal DescCol1 As String = "Description",
                               Optional ByVal DescCol2 As String = "Value",
                               Optional ByVal DescCol3 As String = "Units",
                               Optional ByVal VisibleCol0 As Boolean = True,
                               Optional ByVal VisibleCol1 As Boolean = True,
                               Optional ByVal VisibleCol2 As Boolean = True,
                               Optional ByVal VisibleCol3 As Boolean = True
                               ) As Boolean

        Try
            Dim _WPFUserInput = New WPFUserInputAnd2DG(userInputClass, userInputDGClass, userInputDGClass1, windowTitle, MinWidth:=minWidth, MinHeight:=minHeight, ShowButtons:=True, ShowControls:=ShowControls, DescCol0:=DescCol0, DescCol1:=DescCol1, DescCol2:=DescCol2, DescCol3:=DescCol3, VisibleCol0:=VisibleCol0, VisibleCol1:=VisibleCol1, VisibleCol2:=VisibleCol2, VisibleCol3:=VisibleCol3)
            Return Saved
        Catch ex As Exception
            WPFError.ShowMessage(ex)
            Return False
        End Try
    End Function

End Class

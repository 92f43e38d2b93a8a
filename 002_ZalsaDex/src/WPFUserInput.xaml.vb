' Modal dialog that edits the object returned by Clone and passes the edits back to the caller's
' IUserInput only when the button bar reports Saved. The constructor does the whole job: it
' clones, binds the clone to a UCUserInput grid with the given column captions and visibilities,
' shows the window modally, then calls UpdateFrom. Edit wraps construction and returns the Saved
' flag, or False after showing any exception.
Imports System.Windows

Public Class WPFUserInput
    Public Sub New(ByRef UserInputClass As IUserInput,
                   ByVal windowTitle As String,
                   Optional ByVal DescCol0 As String = "Parameters",
                   Optional ByVal DescCol1 As String = "Description",
                   Optional ByVal DescCol2 As String = "Value",
                   Optional ByVal DescCol3 As String = "Units",
                   Optional ByVal VisibleCol0 As Boolean = True,
                   Optional ByVal VisibleCol1 As Boolean = True,
                   Optional ByVal VisibleCol2 As Boolean = True,
                   Optional ByVal VisibleCol3 As Boolean = True,
                   Optional ByVal Col2MinWidth As Integer = 10,
                   Optional ByVal showCancelButton As Boolean = True,
                   Optional ByVal owner As Window = Nothing)
        InitializeComponent()

        Me.Title = windowTitle

        ' The DataContext and the grid bind to this clone. The caller's object receives the values
        ' only through UpdateFrom after a save.
        Dim _UserInputClass = UserInputClass.Clone

        Me.DataContext = _UserInputClass

        Dim UCUserInput = New UCUserInput(_UserInputClass, DescCol0, DescCol1, DescCol2, DescCol3, VisibleCol0, VisibleCol1, VisibleCol2, VisibleCol3, Col2MinWidth)
        GridUC.Children.Add(UCUserInput)

        ' The button bar gets the caller's original object, not the clone the grid edits.
        ButtonBar.UserInput = UserInputClass

        Me.Title = windowTitle

        If showCancelButton = False Then ButtonBar.CancelButton.Visibility = Visibility.Collapsed

        Me.Owner = owner
        ' ShowDialog blocks here, so the Saved check below runs only after the window has closed.
        Me.ShowDialog()

        ' UpdateFrom gets True as its second argument. On any outcome other than Saved, the
        ' caller's object is not touched.
        If ButtonBar.Saved Then UserInputClass.UpdateFrom(_UserInputClass, True)
    End Sub

    Public Shared Function Edit(
                               ByRef UserInputClass As IUserInput,
                               ByVal windowTitle As String,
                               Optional ByVal DescCol0 As String = "Parameters",
                               Optional ByVal DescCol1 As String = "Description",
                               Optional ByVal DescCol2 As String = "Value",
                               Optional ByVal DescCol3 As String = "Units",
                               Optional ByVal VisibleCol0 As Boolean = True,
                               Optional ByVal VisibleCol1 As Boolean = True,
                               Optional ByVal VisibleCol2 As Boolean = True,
                               Optional ByVal VisibleCol3 As Boolean = True,
                               Optional ByVal Col2MinWidth As Integer = 10,
                               Optional ByVal showCancelButton As Boolean = True,
                               Optional ByVal owner As Window = Nothing
                               ) As Boolean

        Try
            Dim _WPFUserInput = New WPFUserInput(UserInputClass, windowTitle, DescCol0:=DescCol0, DescCol1:=DescCol1, DescCol2:=DescCol2, DescCol3:=DescCol3, VisibleCol0:=VisibleCol0, VisibleCol1:=VisibleCol1, VisibleCol2:=VisibleCol2, VisibleCol3:=VisibleCol3, Col2MinWidth:=Col2MinWidth, showCancelButton:=showCancelButton, owner:=owner)
            Return _WPFUserInput.ButtonBar.Saved
        Catch ex As Exception
            WPFError.ShowMessage(ex)
            Return False
        End Try
    End Function

End Class

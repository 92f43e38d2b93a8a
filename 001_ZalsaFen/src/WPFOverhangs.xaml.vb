Imports ZalsaDex
Imports System.Windows
Imports System.Windows.Threading
Imports System.Windows.Controls

Public Class WPFOverhangs

    Private ReadOnly Property UCUserInputsDG As UCUserInputDG

    Private ReadOnly Property UCUserInputs As UCUserInput

    Private ReadOnly Property ButtonBar As UCButtonBar

    ''' <summary>
    ''' This is Shared, so it holds the result of the most recently closed dialog. Edit reads it
    ''' here rather than from the window instance.
    ''' </summary>
    Public Shared Property Saved As Boolean

    Private Property UserInput As IUserInput

    Private Property UserInputDG As IUserInputs

    Private Property OHClone As ClsOverhang_Collection

    ''' <summary>
    ''' This constructor shows the window modally and blocks until it closes. Afterwards it replaces
    ''' OH with the clone when not saved, and Edit relies on all of this happening here.
    ''' </summary>
    Public Sub New(ByRef OH As ClsOverhang_Collection, windowTitle As String, minWidth As Double, minHeight As Double, ShowControls As Boolean,
        Optional ByVal DescCol0 As String = "Parameters", Optional ByVal DescCol1 As String = "Description", Optional ByVal DescCol2 As String = "Value", Optional ByVal DescCol3 As String = "Units",
        Optional ByVal VisibleCol0 As Boolean = True, Optional ByVal VisibleCol1 As Boolean = True, Optional ByVal VisibleCol2 As Boolean = True, Optional ByVal VisibleCol3 As Boolean = True)
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        OHClone = OH.Clone()
        ' Both controls edit OH itself through two interfaces. That is why the clone is taken
        ' beforehand.
        UserInputDG = OH
        UserInput = OH
        ' sets the images in the user interface
        ImageBuilding.Source = ToBitmapImage(My.Resources.Custom_Overhang)
        ImageNone.Source = ToBitmapImage(My.Resources.Overhang_None)
        ImageSoffit.Source = ToBitmapImage(My.Resources.Overhang_Soffit)
        ImageOverhang.Source = ToBitmapImage(My.Resources.Overhang_OH)
        ' The XAML starts this image Collapsed, and this line is the only place it is shown.
        ImageBuilding.Visibility = Visibility.Visible
        ' creates a new datagrid
        UCUserInputsDG = New UCUserInputDG(UserInputDG, ShowControls:=ShowControls)
        ' creates a new datagrid
        UCUserInputs = New UCUserInput(UserInput, DescCol0, DescCol1, DescCol2, DescCol3, VisibleCol0, VisibleCol1, VisibleCol2, VisibleCol3)
        ' creates the BottomBar of WPF forms
        ButtonBar = New UCButtonBar With {
            .UserInput = UserInput
        }

        ' update user interface
        Grid.SetRow(UCUserInputs, 1)
        Grid.SetColumn(UCUserInputs, 0)
        GridUC.Children.Add(UCUserInputs)
        ' update user interface
        Grid.SetRow(UCUserInputsDG, 3)
        ' Row 3 is the star row, so the datagrid takes all extra height. Rows 1 and 4 size to
        ' their content.
        Grid.SetColumn(UCUserInputsDG, 0)
        GridUC.Children.Add(UCUserInputsDG)
        ' update user interface
        Grid.SetRow(ButtonBar, 4)
        Grid.SetColumn(ButtonBar, 0)
        GridUC.Children.Add(ButtonBar)

        ' sets window properties
        Title = windowTitle
        Me.MinHeight = minHeight
        Me.MinWidth = minWidth
        ' The window opens at its minimum size.
        Height = minHeight
        Width = minWidth

        ' set the save command of the save button in the BottomBar
        SaveButtonHelper.SaveButtonBinding(ButtonBar.SaveButton, OH)

        ' display the form
        ShowDialog()
        Saved = ButtonBar.Saved

        ' sets the variable whether the form was saved or not
        Saved = ButtonBar.Saved

        ' if the form isn't saved the original object is returned to OH
        If Not Saved Then OH = OHClone
    End Sub

    ''' <summary>
    ''' Returns True when saved. OH is ByRef, so after a cancel the caller holds the pre-edit clone
    ''' instead of the edited object.
    ''' </summary>
    Public Shared Function Edit(ByRef OH As ClsOverhang_Collection, windowTitle As String,
        Optional minWidth As Double = 950, Optional minHeight As Double = 650, Optional ByVal ShowControls As Boolean = False,
        Optional ByVal DescCol0 As String = "Parameters", Optional ByVal DescCol1 As String = "Description", Optional ByVal DescCol2 As String = "Value", Optional ByVal DescCol3 As String = "Units",
        Optional ByVal VisibleCol0 As Boolean = True, Optional ByVal VisibleCol1 As Boolean = True, Optional ByVal VisibleCol2 As Boolean = True, Optional ByVal VisibleCol3 As Boolean = True) As Boolean
        Dim original As ClsOverhang_Collection = Nothing
        Try
            original = OH.Clone()
            ' Display the Window
            Dim window As New WPFOverhangs(OH, windowTitle, minWidth, minHeight, ShowControls, DescCol0, DescCol1, DescCol2, DescCol3, VisibleCol0, VisibleCol1, VisibleCol2, VisibleCol3)
            Return Saved
        Catch ex As Exception
            WPFError.ShowMessage(ex)
            ' On an exception the error is shown, OH is put back to its pre-edit copy and False
            ' is returned.
            If original IsNot Nothing Then OH = original
            Return False
        End Try
    End Function

    Private Sub UpdateSaveBinding()
        SaveButtonHelper.SaveButtonBinding(ButtonBar.SaveButton, New Object() {UserInput, UserInputDG})
    End Sub

End Class

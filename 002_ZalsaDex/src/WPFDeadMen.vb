' Opens a modal deadman editor built from the caller's input through a shared grid builder. In
' symmetrical mode the grid is locked and three text boxes drive every deadman. Each edit spreads
' one elevation and radius to all of them and spaces their orientations evenly around 360 degrees.
' Spring-support editing is enabled only when the Springs flag is set, and Edit returns the grid's
' saved state.
Imports System.Windows.Controls

Public Class WPFDeadMen

    Private ReadOnly Property UserInputDG As UCUserInputDG
    Private Property DeadMenClass As ClsDMSet

    Sub New(ByRef userInputClass As IUserInputs)

        ' This call is required by the designer.
        InitializeComponent()

        ' Code below reads DeadMenClass, so it must hold the deadman set once this call returns.
        Me.UserInputDG = BuildDG(userInputClass, DeadMenClass, GridUC, True, True)
        Me.UserInputDG.ButtonsShowMin()

        If Not Flags.Stack.Springs Then
            Me.SpringsMenu.IsEnabled = False
            Me.SpringsMenu.ToolTip = "This feature is available only in the 'Ultimate' version of ValretroStack." & vbCrLf &
                                 vbCrLf &
                                 "Allows you to define rigid or spring stiffness for Radial and Vertical supports of Deadmen."
        Else
            Me.SpringsMenu.ToolTip = "This feature is in Beta testing and should be used with caution." & vbCrLf &
                                 "Once testing is complete it will become a feature that is available only in the 'Ultimate' version of ValretroStack." & vbCrLf &
                                 vbCrLf &
                                 "Allows you to define rigid or spring stiffness for Radial and Vertical supports of Deadmen."
        End If

        ' While symmetrical, the grid is disabled and its buttons are hidden, so only the text
        ' boxes below can change values.
        If DeadMenClass.Symmetrical Then
            Me.UserInputDG.ButtonsHide()
            Me.UserInputDG.DGMain.IsEnabled = False
            Me.SymmetricalPanel.Visibility = Windows.Visibility.Visible
            Me.Title = "Symmetrical Deadmen"
            Me.MinHeight = 420

            Me.ElevationTextBlock.Text = If(UnitsGlobal = "ENGLISH", "(ft)", "(m)")
            Me.RadiusTextBlock.Text = If(UnitsGlobal = "ENGLISH", "(ft)", "(m)")

            ' The first deadman's values seed the boxes, and the other deadmen are derived from
            ' them.
            Dim elevation As String = Unit.Elevation.Flex3.SendStrToForm(DeadMenClass(0).Elevation, False, True)
            Dim Radius As String = Unit.Length.Ft_m_3places.SendStrToForm(DeadMenClass(0).Radius, False, False)
            Dim Theta As Double = DeadMenClass(0).Orientation

            Me.ElevationTextBox.Text = elevation
            Me.RadiusTextBox.Text = Radius
            Me.OrientationTextBox.Text = Theta
            Me.SymmetricalButton.Content = DeadMenClass.Springs.ButtonText
        End If
        Me.ShowDialog()

    End Sub

    Private Sub UpdateSymetrical()

        Dim elevation = Unit.Elevation.Flex3.GetValFromForm(Me.ElevationTextBox.Text, UnitsGlobal, True)
        Dim Radius = Unit.Length.Ft_m_3places.GetValFromForm(Me.RadiusTextBox.Text)
        ' Worked example: with 3 deadmen the increment is 120, so a start orientation of 10 gives
        ' 10, 130 and 250.
        Dim Increment As Double = 360 / DeadMenClass.Count
        ' Val reads only the leading numeric part of the text, and it yields 0 when there is none.
        Dim Theta As Double = Val(Me.OrientationTextBox.Text)
        For Each DeadMen As ClsDeadman In DeadMenClass
            DeadMen.Elevation = elevation
            DeadMen.Radius = Radius
            DeadMen.Orientation = Theta
            ' Each deadman is rotated one increment further than the previous one, in the set's
            ' enumeration order.
            Theta += Increment
            DeadMen.RaisePropertyChangedAll()
        Next

    End Sub

    Public Shared Function Edit(ByRef userInputClass As IUserInputs) As Boolean

        Dim x As New WPFDeadMen(userInputClass)
        ' Saved comes from the grid control and not from this window.
        Edit = x.UserInputDG.Saved

    End Function

    Private Sub ElevationTextBox_PreviewKeyDown(sender As Object, e As Windows.Input.KeyEventArgs) Handles ElevationTextBox.PreviewKeyDown, RadiusTextBox.PreviewKeyDown, OrientationTextBox.PreviewKeyDown

        TextBoxValidator.DoubleSign(sender, e)

    End Sub

    ''' <summary>
    ''' Every text change in any of the three boxes rewrites all deadmen at once.
    ''' </summary>
    Private Sub OrientationTextBox_TextChanged(sender As Object, e As TextChangedEventArgs) Handles OrientationTextBox.TextChanged, RadiusTextBox.TextChanged, ElevationTextBox.TextChanged

        UpdateSymetrical()

    End Sub

    Private Sub SymmetricalButton_Click(sender As Object, e As Windows.RoutedEventArgs) Handles SymmetricalButton.Click

        ' Deadmen are validated only when the spring dialog reports a save.
        If WPFUserInput.Edit(DeadMenClass.Springs, "Spring Supports", "Parameters", "Description", "Value", "Units", True, True, True, True, 10, True, Nothing) Then
            For Each SGD As ClsDeadman In DeadMenClass
                SGD.Validate()
            Next
        End If
        ' The button caption is refreshed whether or not the spring edit was saved.
        Me.SymmetricalButton.Content = DeadMenClass.Springs.ButtonText

    End Sub

End Class

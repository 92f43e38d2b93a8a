' Runs a modal dialog that edits the three-color cubic gradient background of the shared
' Eyeshot2D.VPDesign viewport. Working copies of the colors and the middle-color position start
' from the globals in Eyeshot_Methods. Each color pick, preset button or scrollbar move changes a
' copy and calls SetBackgroundColors to repaint the viewport at once. Only BtnSave writes the
' copies back to the globals and sets Updated, which Edit returns after ShowDialog closes.
Imports System.Windows
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media
Imports ZalsaDex.Eyeshot_Methods

Partial Public Class WPFBackground

    Private ReadOnly DlgColor As New Forms.ColorDialog
    ''' <summary>
    ''' These initializers read the globals when the form is built, so each opening starts from the
    ''' last saved values.
    ''' </summary>
    Private Property NewColorTop As Color = ColorBackgroundTop
    Private Property NewColorMiddle As Color = ColorBackgroundInt
    Private Property NewColorBottom As Color = ColorBackgroundBot
    Private Property NewColorPosition As Double = ColorBackgroundIntPos
    Private Property Updated As Boolean = False

    Sub New()
        InitializeComponent()
        Eyeshot2D.VPDesign.CreateControl()
    End Sub

    ''' <summary>
    ''' Launch the background window
    ''' </summary>
    Shared Function Edit() As Boolean
        ' A new form is built on each call, so Updated is True only if Save was clicked in this
        ' session.
        Dim Frm As New WPFBackground
        Frm.ShowDialog()
        Return Frm.Updated
    End Function

    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs)
        Try
            With Eyeshot2D.VPDesign
                .ActiveViewport.Background.StyleMode = devDept.Graphics.backgroundStyleType.CubicGradient
                ' The scrollbar works in hundredths while the position is a fraction, so 0.2
                ' becomes 20; ValueChanged then divides it back.
                VScrollBar.Value = NewColorPosition * 100
                SetBackgroundColors()
            End With
        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try
    End Sub

    Private Sub SetBackgroundColors()
        With Eyeshot2D.VPDesign
            ' All four values are pushed every time, so one changed setting repaints with the rest
            ' kept as they are.
            .ActiveViewport.Background.TopColor = WPFEyeShot.ToBrush(NewColorTop)
            .ActiveViewport.Background.BottomColor = WPFEyeShot.ToBrush(NewColorBottom)
            .ActiveViewport.Background.IntermediateColor = WPFEyeShot.ToBrush(NewColorMiddle)
            .ActiveViewport.Background.IntermediateColorPosition = NewColorPosition
            .CompileUserInterfaceElements()
            .Refresh()
        End With
    End Sub

    ''' <summary>
    ''' Committing happens here only; the other buttons change just the working copies and the
    ''' preview.
    ''' </summary>
    Private Sub BtnSave_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles BtnSave.Click
        ' Update Global variable in Eyeshot_Methods
        ColorBackgroundTop = NewColorTop
        ColorBackgroundBot = NewColorBottom
        ColorBackgroundInt = NewColorMiddle
        ColorBackgroundIntPos = NewColorPosition
        Updated = True

        Me.Close()
    End Sub

    ''' <summary>
    ''' Top Color
    ''' </summary>

    Private Sub BtnTop_Click(sender As Object, e As RoutedEventArgs) Handles BtnTop.Click
        'Open the dialog
        If DlgColor.ShowDialog() = Forms.DialogResult.OK Then
            ' One ColorDialog is shared by all three buttons, and a cancelled dialog leaves the
            ' current color and the preview untouched.
            NewColorTop = WPFEyeShot.ToMediaColor(DlgColor.Color)
            SetBackgroundColors()
        End If
    End Sub

    Private Sub BtnBottom_Click(sender As Object, e As RoutedEventArgs) Handles BtnBottom.Click
        'Open the dialog
        If DlgColor.ShowDialog() = Forms.DialogResult.OK Then
            NewColorBottom = WPFEyeShot.ToMediaColor(DlgColor.Color)
            SetBackgroundColors()
        End If
    End Sub

    Private Sub BtnMiddle_Click(sender As Object, e As RoutedEventArgs) Handles BtnMiddle.Click
        'Open the dialog
        If DlgColor.ShowDialog() = Forms.DialogResult.OK Then
            NewColorMiddle = WPFEyeShot.ToMediaColor(DlgColor.Color)
            SetBackgroundColors()
        End If
    End Sub

    Private Sub BtnDefault_Click(sender As Object, e As RoutedEventArgs) Handles BtnDefault.Click
        Try
            ' The preset sets all four values, then syncs the scrollbar so the slider matches the
            ' 0.2 position.
            NewColorTop = Color.FromArgb(255, 152, 185, 206)
            NewColorMiddle = Color.FromArgb(255, 255, 255, 255)
            NewColorBottom = Color.FromArgb(255, 152, 185, 206)
            NewColorPosition = 0.2
            VScrollBar.Value = NewColorPosition * 100
            SetBackgroundColors()
        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try
    End Sub

    Private Sub BtnWhite_Click(sender As Object, e As RoutedEventArgs) Handles BtnWhite.Click
        Try
            NewColorTop = Color.FromArgb(255, 255, 255, 255)
            NewColorMiddle = Color.FromArgb(255, 255, 255, 255)
            NewColorBottom = Color.FromArgb(255, 255, 255, 255)
            NewColorPosition = 0.2
            VScrollBar.Value = NewColorPosition * 100
            SetBackgroundColors()
        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try
    End Sub

    Private Sub VScrollBar_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double)) Handles VScrollBar.ValueChanged
        ' A slider value of 35 gives a position of 0.35 and an immediate repaint.
        NewColorPosition = VScrollBar.Value / 100
        SetBackgroundColors()
    End Sub

End Class

' A modal WPF dialog that picks a ValretroStack (.stk) file and chooses lift and tail option IDs
' with radio buttons. LaunchForm copies the caller's ByRef values into properties, sets which
' controls are visible, fills the controls through Update_Form and then blocks in ShowDialog. The
' ByRef arguments are written back only when BtnOK has set Saved, so Cancel or closing the window
' leaves the caller's values untouched. Browse and typing in the textbox both keep
' ValretroStackFile in step with the textbox.
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports ZalsaDex.Valretro_ApplicationInfo
Partial Public Class WPFValretroStackWiz

    Private Property ValretroStackFile As String = ""

    Private Property LiftID As String
    Private Property TailID As String
    Public Property Saved As Boolean = False

    ''' <summary>
    ''' Setting ShowFile also shows or hides the file label, the textbox and the Browse button
    ''' together, so these three controls are toggled only through this property.
    ''' </summary>
    Private Property ShowFile As Boolean
        Get
            Return _ShowFile
        End Get
        Set(value As Boolean)
            _ShowFile = value
            TbkValretroStackFile.Visibility = value.ToVisibility
            TbxValretroStackFile.Visibility = value.ToVisibility
            BtnBrowse.Visibility = value.ToVisibility
        End Set
    End Property

    Private _ShowFile As String

    ''' <param name="_ShowFile">Show textbox and browse/get button.  Hide if file already found.  SCC Family Designs
    ''' are to be sizeable (Hide)</param>
    ''' <param name="FormTitle">Origin Form or application calling the form.  This affects the Stack General Options Name Labels.</param>
    Public Sub LaunchForm(ByRef _ValretroStackFile As String, ByRef _Lift_ID As String, ByRef _Tail_ID As String, _ShowFile As Boolean, FormTitle As String, appSource As String)
        ' The field starts with the incoming file value, or at the drive root of the
        ' APPINFO("") path when none is given.
        ValretroStackFile = If(String.IsNullOrEmpty(_ValretroStackFile), IO.Directory.GetDirectoryRoot(APPINFO("").ToString), _ValretroStackFile)
        LiftID = _Lift_ID
        TailID = _Tail_ID
        ShowFile = _ShowFile
        Me.Title = FormTitle
        ' appSource is upper-cased, so "mecastack" and "MecaStack" both match; any other value
        ' leaves both labels unchanged.
        Select Case appSource.ToUpper
            Case "MECASTACK"
                TbkStack.Visibility = Visibility.Visible
            Case "QUALATIA"
                TbkLug.Visibility = Visibility.Visible
        End Select
        Update_Form()
        ' ShowDialog blocks until the window closes, so the copy-back below runs only after OK or
        ' Cancel has been handled.
        Me.ShowDialog()
        If Saved Then
            _ValretroStackFile = ValretroStackFile
            _Lift_ID = LiftID
            _Tail_ID = TailID
        End If
    End Sub

    Private Sub BtnBrowse_Click(sender As Object, e As RoutedEventArgs) Handles BtnBrowse.Click
        Dim dlg As New System.Windows.Forms.OpenFileDialog
        dlg.DefaultExt = "stk"
        dlg.FileName = "*.stk"
        dlg.Filter = "ValretroStack|*.stk"
        Try
            ' The start folder is the file's folder when the path is a file, or the path itself
            ' when it is a folder; otherwise, or if either check throws, it is the drive root of
            ' the APPINFO("") path.
            If ValretroStackFile.FileExists Then
                dlg.InitialDirectory = IO.Path.GetDirectoryName(ValretroStackFile)
            ElseIf IO.Directory.Exists(ValretroStackFile) Then
                dlg.InitialDirectory = ValretroStackFile
            Else
                dlg.InitialDirectory = IO.Directory.GetDirectoryRoot(APPINFO("").ToString)
            End If
        Catch ex As Exception
            dlg.InitialDirectory = IO.Directory.GetDirectoryRoot(APPINFO("").ToString)
        End Try

        dlg.ShowDialog()
        ' If FileName is still the "*.stk" placeholder or is empty, no file was picked and the
        ' stored path stays as it was.
        If dlg.FileName = "*.stk" Or dlg.FileName = "" Or Not dlg.CheckFileExists Then Exit Sub
        ValretroStackFile = dlg.FileName
        TbxValretroStackFile.Text = ValretroStackFile
    End Sub

    Private Sub BtnCancel_Click(sender As Object, e As RoutedEventArgs) Handles BtnCancel.Click
        Me.Close()
    End Sub

    Private Sub BtnOK_Click(sender As Object, e As RoutedEventArgs) Handles BtnOK.Click


        ' The file is checked only while the file controls are visible; with ShowFile False,
        ' whatever text is in the box is accepted.
        If ShowFile Then
            ' Existence is tested before the extension, so an existing "C:\a.txt" fails only the
            ' second test; the extension is upper-cased, so ".Stk" passes.
            If TbxValretroStackFile.Text.IsBlank OrElse Not File.Exists(TbxValretroStackFile.Text) Then
                ValretroBox.Show("The file chosen does not exist, please double check", "", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
                Exit Sub
            ElseIf Not Path.GetExtension(TbxValretroStackFile.Text).ToUpper = ".STK" Then
                ValretroBox.Show("The file chosen is not a ValretroStack file (*.stk), please try again.", "", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
                Exit Sub
            End If
        End If
        Saved = True
        ' This maps the lift radio buttons back to the IDs that Update_Form reads; when neither
        ' Lugs nor Stubs is checked, the result is Trunnion.
        If RdLugs.IsChecked Then
            LiftID = "Lug_Cylinder_Vertical"
        ElseIf RdStubs.IsChecked Then
            LiftID = "Lug_Cylinder_Stub"
        Else
            LiftID = "Lug_Cylinder_Trunnion"
        End If

        TailID = "Lug_Cylinder_Longitudinal"

        ValretroStackFile = TbxValretroStackFile.Text
        Me.Close()
    End Sub

    Private Sub Update_Form()
        TbxValretroStackFile.Text = ValretroStackFile

        ' Any other LiftID, including Nothing, selects Trunnion, which matches the default branch
        ' in BtnOK.
        Select Case LiftID
            Case "Lug_Cylinder_Stub"
                RdStubs.IsChecked = True
            Case "Lug_Cylinder_Vertical"
                RdLugs.IsChecked = True
            Case Else
                RdTrunnion.IsChecked = True
        End Select

        ' Any TailID other than the Longitudinal string, including Nothing, selects the rings
        ' option.
        Select Case TailID
            Case "Lug_Cylinder_Longitudinal"
                'Other value is from the PHMSA Design
                RdTailStiff.IsChecked = True
            Case Else
                RdTailRings.IsChecked = True
        End Select
    End Sub

    Private Sub SourceDestination_TextChanged(sender As Object, e As TextChangedEventArgs) Handles TbxValretroStackFile.TextChanged
        ' This runs on every text change, including the one Update_Form causes when it fills the
        ' box.
        FileExistsValidation(TbxValretroStackFile)
        ' Typed paths also update ValretroStackFile, so Browse starts from what was typed.
        ValretroStackFile = TbxValretroStackFile.Text
    End Sub

    Private Sub Hyperlink_RequestNavigate(sender As Object, e As System.Windows.Navigation.RequestNavigateEventArgs)
        System.Diagnostics.Process.Start(e.Uri.AbsoluteUri)
        e.Handled = True
    End Sub
End Class

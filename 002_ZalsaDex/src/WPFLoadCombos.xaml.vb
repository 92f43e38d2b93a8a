' Runs a modal dialog for editing a set of load combinations supplied through IUserInputs, with a
' combination grid plus Automatic/Manual and ASD/LRFD radio choices. The constructor builds the
' grid, clones the inputs and then blocks in ShowDialog. When the window closes it either commits
' the radio choices after OK or restores the inputs from the clone, and Edit reports which
' happened. Save and Load pass the collection through its FileIO method, with the shared
' ReadOrWrite value choosing the direction. LoadControls keeps grid enablement, warning text and
' the ASD/LRFD radios in step with the collection.
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices.ComTypes
Imports System.Windows
Imports System.Windows.Controls
Imports Microsoft.Win32

Class WPFLoadCombos
    Private Property LoadCombo_Col As ClsLoadCombo_Collection
    Private Property Help As ClsOutput_Collection
    ''' <summary>
    ''' Becomes True only in the OK handler, so any other way of closing makes the constructor roll
    ''' back and Edit return False.
    ''' </summary>
    Private Property Saved As Boolean = False

    Public Sub New(ByRef ComboInputClass As IUserInputs)

        InitializeComponent()

        ' LoadCombo_Col is assigned nowhere else in this class, so every later member relies on
        ' this call supplying the collection.
        UIDG.BuildDG(ComboInputClass, LoadCombo_Col, StackLoadCombos, False, True)
        Me.Help = HelpBuilders.Help(ComboInputClass, 0, System.Windows.HorizontalAlignment.Center)
        SaveButtonHelper.SaveButtonBinding(SaveButton, LoadCombo_Col)

        'BUTTON UNIT CLONE
        Dim ButtonUnitClone As IUserInputs = ComboInputClass.Clone

        ' Created only to read its help strings for the tooltips, then released.
        Dim tempobject As New ClsLoadCombo
        LoadButton.ToolTip = tempobject.HelpLoad
        SaveButton.ToolTip = tempobject.HelpSave
        RdAutomatic.ToolTip = tempobject.HelpLoadGeneration
        RdManual.ToolTip = tempobject.HelpLoadGeneration
        RdASD.ToolTip = tempobject.HelpStressBasis
        RdLRFD.ToolTip = tempobject.HelpStressBasis
        DescriptionButton.ToolTip = tempobject.HelpCodeSummary
        tempobject = Nothing

        ' Blocks until the window closes, so the code below runs after editing is finished, while
        ' the clone still holds the values from before the dialog opened.
        ShowDialog()


        If Saved = True Then
            ' The ASD choice reaches the collection only here, after OK, while Automatic is also
            ' kept current by the Checked handler.
            LoadCombo_Col.ASD = RdASD.IsChecked.Value
            LoadCombo_Col.Automatic = RdAutomatic.IsChecked.Value
        Else
            ' A close without OK restores the inputs from the pre-dialog clone, undoing grid and
            ' radio changes.
            ComboInputClass.UpdateFrom((ButtonUnitClone), True)
        End If

    End Sub
    ''' <summary>
    ''' Returns only after the dialog closes, because the constructor shows it modally.
    ''' </summary>
    Public Shared Function Edit(ByRef ComboInputClass As IUserInputs) As Boolean
        Dim e As New WPFLoadCombos(ComboInputClass)
        Return e.Saved
    End Function

    Private Sub WPFLoadCombos_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Loaded

        WPFHelpers.SelectRadio(LoadCombo_Col.Automatic, RdAutomatic, RdManual)

    End Sub

    ''' <summary>
    ''' Handles Checked for both buttons, so whichever one becomes checked, Automatic is re-read
    ''' from RdAutomatic and the controls are refreshed.
    ''' </summary>
    Private Sub RdAutomatic_CheckedChanged(sender As Object, e As EventArgs) Handles RdAutomatic.Checked, RdManual.Checked
        LoadCombo_Col.Automatic = Me.RdAutomatic.IsChecked.Value
        LoadControls()

    End Sub

    Private Sub BtnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkayButton.Click
        Saved = True

    End Sub


    Private Sub BtnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveButton.Click
        Try
            Dim openfile As New SaveFileDialog
            openfile.DefaultExt = "MS_COMB"
            openfile.FileName = "*"
            openfile.Filter = "Load Combinations|*.MS_COMB"
            openfile.FilterIndex = 1
            If openfile.ShowDialog() <> True Then Exit Sub

            Dim File As String = openfile.FileName
            ' The mode is set and the writer list is emptied before FileIO runs, and FileIOWriter
            ' then writes the result to the chosen file.
            ReadOrWrite = "WRITE"
            FileIOWriterList.Clear()
            LoadCombo_Col.FileIO("")
            FileIOWriter(File)

        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try

    End Sub

    Private Sub BtnLoad_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LoadButton.Click
        Try
            Dim rst As MessageBoxResult = ValretroBox.Show("This will delete current load cases, do you wish to proceed? 'YES' to delete, 'NO' to keep current combinations.",
                                                      "Replace Current Combinations with those from a file?",
                                                      MessageBoxButton.YesNo,
                                                      MessageBoxImage.None,
                                                      MessageBoxResult.None,
                                                      "Yes",
                                                      "No",
                                                      "Cancel")
            ' Any answer other than Yes leaves the current combinations untouched.
            If rst <> MessageBoxResult.Yes Then Exit Sub

            Dim openfile As New OpenFileDialog
            openfile.DefaultExt = "MS_COMB"
            openfile.FileName = ""
            openfile.Filter = "Load Combinations|*.MS_COMB"
            openfile.FilterIndex = 1
            ' The dialog result is ignored, and a cancel leaves FileName empty, which the
            ' File.Exists test below turns into an early exit.
            openfile.ShowDialog()
            Dim File As String = openfile.FileName
            If System.IO.File.Exists(File) = False Then Exit Sub

            ValretroFileIO.ReadFile(File, True)

            ' The file is read first, and then FileIO in read mode loads it into the collection.
            ReadOrWrite = "READ"
            LoadCombo_Col.FileIO("")
            ' Combinations read from a file are treated as manual, and the controls are refreshed
            ' here as well, since Checked does not fire when Manual is already checked.
            LoadCombo_Col.Automatic = False
            RdManual.IsChecked = True
            LoadControls()

        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try

    End Sub


    Private Sub LoadControls()
        Try
            ' In Automatic mode the grid and GroupBox1 are disabled, so combinations can be edited
            ' only in Manual mode.
            Me.StackLoadCombos.IsEnabled = Not LoadCombo_Col.Automatic
            Me.GroupBox1.IsEnabled = Not LoadCombo_Col.Automatic

            LblWarning.Text = If(Me.RdAutomatic.IsChecked, "The data can not be modified since the Automatic option is selected", "The user has complete control over the values entered.")

            WPFHelpers.SelectRadio(LoadCombo_Col.ASD, RdASD, RdLRFD)

        Catch ex As Exception
            WPFError.ShowMessage(ex)

        End Try
    End Sub


    Private Sub BtnDesc_Click(sender As Object, e As EventArgs) Handles DescriptionButton.Click
        ' IsChecked is nullable, and an unset value counts as not checked, so it falls through to
        ' the manual message.
        If RdAutomatic.IsChecked Then
            If LoadCombo_Col.Description IsNot Nothing Then
                ValretroBox.Show(ValretroFunctions.List_to_String(LoadCombo_Col.Description), "Load Combination Info", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
            Else
                ValretroBox.Show("There is no description for this set of load combinations.", "Load Combination Info", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
            End If
        Else
            ValretroBox.Show("The load combinations have been manually specified by the user.", "Load Combination Info", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
        End If

    End Sub


    Private Sub HelpButton_Click(sender As Object, e As RoutedEventArgs) Handles HelpButton.Click
        WPFOutput.ViewHelp("Load Combinations", Help)
    End Sub
End Class

' Runs a modal dialog that edits a ClsGenerate_Elevs object, choosing whether windward wall
' pressures use the mean roof height, an automatic elevation increment, or a manual list of
' elevations. LaunchForm stores the object and the C&C flag, then shows the window. The Loaded
' handler copies the object's mode, increment and manual list into the radio buttons, text box and
' grid, converting elevations to display units. Radio button handlers show only the panel for the
' checked mode. Save converts the entries back and writes them into the object before hiding the
' window, while Cancel hides it without writing.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports ZalsaDex

Public Class WPFGenerateElevs
    Implements INotifyPropertyChanged
    ''' <summary>
    ''' Selects C&amp;C wording over MWFRS wording in every help string and tooltip; LaunchForm sets
    ''' it before ShowDialog, so Loaded sees the final value.
    ''' </summary>
    Private IsCC As Boolean = False
    ''' <summary>
    ''' Save writes the chosen mode, increment and manual elevations into this object, and
    ''' LaunchForm assigns it back to its ByRef argument after the dialog returns.
    ''' </summary>
    Friend Property GenerateElevs As ClsGenerate_Elevs
    ''' <summary>
    ''' Rows bound to the grid, holding manual elevations in display units rather than the units
    ''' stored on GenerateElevs.
    ''' </summary>
    Private Display As New List(Of ManualElev)
    Private ReadOnly Property AnalType As String
        Get
            Return If(IsCC, "C&C", "MWFRS")
        End Get
    End Property
    Private ReadOnly Property HelpMeanHt As String
        Get
            Return $"This is the most conservative option to choose.  It will use the mean roof height for the {AnalType} calculations, regardless of where it is on the wall.  According to ASCE 7 the Mean Roof Height must be used for the Leeward and Side walls; however, when this option is selected it uses the mean roof height for the Windward Wall as well."
        End Get
    End Property
    Private ReadOnly Property HelpAuto As String
        Get
            Return $"According to ASCE 7 the Mean Roof Height must be used for the {AnalType} wall components on the Leeward and Side walls; however, when this option is selected then the windward wall will calculate at the automatic elevation increments which you specify." &
                $"This will calculate the {If(IsCC, "C&C pressure for wall zones", "MWFRS Wall Pressures")} at every X distance along the height of the building, where X is the value you enter.  For example, if you have a building that is 100 ft tall, and you select an increment of 10 ft, then the pressure will be calculated at 100 ft, 90 ft, 80 ft, 70 ft, 60 ft, 50 ft, 40 ft, 30 ft, 20 ft and 10 ft."
        End Get
    End Property
    Private ReadOnly Property HelpManual As String
        Get
            Return $"According to ASCE 7 the Mean Roof Height must be used for the {AnalType} wall components on the Leeward and Side walls; however, when this option is selected then the windward wall will calculate pressures only at the elevations which you manually specify.  If your building does not have even increments for stories, or if you only want pressures at a specific elevations then this is the option you would use.  For example, if you have a building that is 100 ft tall and you only want windward pressures at 75 ft and 37.5 ft, then those are the values you enter on this option."
        End Get
    End Property
    ''' <summary>
    ''' Builds the help document for the current mode: an optional title header at TOCLevel, an
    ''' introduction, then one blue header per entry method one level deeper, and a note shown only
    ''' for C&amp;C. For example, TOCLevel 0 puts the title at level 0 and the three method headers
    ''' at level 1.
    ''' </summary>
    Default Friend ReadOnly Property Help(TOCLevel As Integer, OmitTitle As Boolean) As ClsOutput_Collection
        Get
            Dim Output As New ClsOutput_Collection()
            With Output
                If Not OmitTitle Then
                    .AddHdr(TOCLevel, $"{AnalType} Elevation Entry Method", $"{AnalType} Elevation Entry Help")
                    .AddBlank()
                End If
                .AddLineMulti($"According to ASCE 7 the Mean Roof Height must be used for the {AnalType} wall components on the Leeward Walls, Side walls and Roof.  In the case of Windward walls then the elevation of the elevation for the component under consideration may be specified, or the user may elect to take the worst case conservative approach and use the mean roof height.  Here is further explanation on each option: ")
                .AddBlank()
                .AddHdr(TOCLevel + 1, "Mean Height", "Use Mean Roof Height:", "", "NEUTRAL", HorizontalAlignment.Left, Colors.Blue)
                .AddLineMulti(HelpMeanHt)
                .AddBlank()
                .AddHdr(TOCLevel + 1, "Automatic", "Automatically Increment Elevations:", "", "NEUTRAL", HorizontalAlignment.Left, Colors.Blue)
                .AddLineMulti(HelpAuto)
                .AddBlank()
                .AddHdr(TOCLevel + 1, "Manual", "Manually Specify Elevations:", "", "NEUTRAL", HorizontalAlignment.Left, Colors.Blue)
                .AddLineMulti(HelpManual)
                .AddBlank()
                If IsCC Then
                    .AddLineMulti("Not all C&C Methods utilize the Elevation on the windward wall.")
                End If
            End With
            Return Output
        End Get
    End Property
    ''' <summary>
    ''' The setter raises PropertyChanged, but Loaded only adds to the existing list through the
    ''' getter, so no notification fires there and UpdateDataGrid rebinds the grid instead.
    ''' </summary>
    Private Property DisplayManualElev As List(Of ManualElev)
        Get
            Return Display
        End Get
        Set(value As List(Of ManualElev))
            Display = value
            NotifyPropertyChanged("DisplayManualElev")
        End Set
    End Property
    Private Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
    Private Sub NotifyPropertyChanged(info As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(info))
    End Sub
    ''' <summary>
    ''' Attaches the key filter to the TextBox of the first displayed column each time a cell there
    ''' enters edit mode.
    ''' </summary>
    Private Sub HandleNumeric_DataGridCellInput(sender As Object, e As DataGridPreparingCellForEditEventArgs)
        ' Input from numeric keys
        If e.Column.DisplayIndex = 0 Then
            AddHandler TryCast(e.EditingElement, TextBox).PreviewKeyDown, AddressOf DGC_OnPreviewKeyDown
        End If
    End Sub
    Private Sub DGC_OnPreviewKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        ' Return and Tab are left unhandled so they still commit the edit and move focus; every
        ' other key goes to the numeric validator.
        If e.Key.In({Key.Return, Key.Tab}) Then
            e.Handled = False
        Else
            TextBoxValidator.DoubleNoSign(sender, e)
        End If
    End Sub
    ''' <summary>
    ''' ShowDialog blocks until Save or Cancel hides the window, and only then is the object
    ''' assigned back to the ByRef argument.
    ''' </summary>
    Public Sub LaunchForm(ByRef _GenerateElevs As ClsGenerate_Elevs,
                          _Title As String, _IsCC As Boolean)
        Title = _Title
        GenerateElevs = _GenerateElevs
        IsCC = _IsCC
        ShowDialog()
        _GenerateElevs = GenerateElevs
    End Sub
    Private Sub WPFGenerateElevs_Loaded(sender As Object, e As RoutedEventArgs)
        ' Basic_load collapses both panels before the radio buttons are set, so the Checked
        ' handler that fires for the restored mode is what makes its panel visible again.
        Basic_load()
        Try
            LblUnit.Content = PublicUnits.Unit.Elevation.Flex3.UnitParenthesis
            With GenerateElevs
                TxtBxElev.Text = PublicUnits.Unit.Elevation.Flex3.SendStrToForm(.Elev_Inc, False)
                ' Any ElevType other than Automatic or Manual, such as Mean Ht, falls to the
                ' mean-height button, leaving both panels collapsed.
                If .ElevType = "Automatic" Then
                    RdBtnAutoIncElev.IsChecked = True
                ElseIf .ElevType = "Manual" Then
                    RdBtnManual.IsChecked = True
                Else
                    RdBtnConservativeHt.IsChecked = True
                End If
            End With
            If GenerateElevs.Manual_List IsNot Nothing Then
                ' An empty list is seeded with the structure height on the shared object itself,
                ' so that entry stays even if the dialog is then cancelled.
                If GenerateElevs.Manual_List.Count = 0 Then GenerateElevs.Manual_List.Add(CType(ASCE.Standard.Structure, IStructureBase).Ht(Nothing))
                Dim ElevList As List(Of Double) = ListElevNonZero(GenerateElevs.Manual_List)
                For i = 0 To ElevList.Count - 1
                    ' Each stored elevation is formatted in the form's elevation unit and parsed
                    ' back to a Double for its grid row.
                    DisplayManualElev.Add(New ManualElev With {.Manual_List = CDbl(PublicUnits.Unit.Elevation.Flex3.SendStrToForm(Val(ElevList.Item(i)), False, True))})
                Next
            End If
            UpdateDataGrid()

            RdBtnConservativeHt.ToolTip = HelpMeanHt
            RdBtnAutoIncElev.ToolTip = HelpAuto
            RdBtnManual.ToolTip = HelpManual
            TxtBxElev.ToolTip = "Enter the elevation increments where you want C&C windward wall pressures calculated.  For example, for a building 100 ft tall entering 10 ft would calculate C&C pressures at 100 ft, 90 ft, 80 ft, etc.. "
        Catch ex As Exception
            Call ZalsaDex.WPFError.ShowMessage(ex)
        End Try
    End Sub
    Private Sub RdBtnAutoIncElev_Checked(sender As Object, e As RoutedEventArgs) Handles RdBtnAutoIncElev.Checked
        ' Basic_load disabled the text box, so it is re-enabled here; unchecking only collapses
        ' the panel and leaves it enabled.
        StackElev.Visibility = Visibility.Visible
        TxtBxElev.IsEnabled = True
    End Sub
    Private Sub RdBtnAutoIncElev_Unchecked(sender As Object, e As RoutedEventArgs) Handles RdBtnAutoIncElev.Unchecked
        StackElev.Visibility = Visibility.Collapsed
    End Sub
    Private Sub RdBtnManual_Checked(sender As Object, e As RoutedEventArgs) Handles RdBtnManual.Checked
        StackDataGrid.Visibility = Visibility.Visible
    End Sub
    Private Sub RdBtnManual_Unchecked(sender As Object, e As RoutedEventArgs) Handles RdBtnManual.Unchecked
        StackDataGrid.Visibility = Visibility.Collapsed
    End Sub
    Public Sub Basic_load()
        StackElev.Visibility = Visibility.Collapsed
        StackDataGrid.Visibility = Visibility.Collapsed
        TxtBxElev.IsEnabled = False
        DGGenElev.Columns(0).Header = "Elevation " & PublicUnits.Unit.Elevation.Flex3.UnitParenthesis
    End Sub
    Private Sub UpdateDataGrid()
        ' Clearing ItemsSource first forces the grid to re-read the plain List, which raises no
        ' change notifications of its own.
        DGGenElev.ItemsSource = Nothing
        DGGenElev.ItemsSource = DisplayManualElev
    End Sub
    Private Sub BtnSave_Click(sender As Object, e As RoutedEventArgs) Handles BtnSave.Click
        Try
            If RdBtnAutoIncElev.IsChecked Then
                ' A zero increment shows a warning and leaves the sub before Hide, so the dialog
                ' stays open and nothing is written. For example, entering 0 makes IsZero true and
                ' the previous ElevType and Elev_Inc stay as they were.
                If PublicUnits.Unit.Elevation.Flex3.GetValFromForm(TxtBxElev.Text, UnitsGlobal).IsZero Then
                    Call ValretroBox.Show("Automatically Increment Elevations should be greater then zero.", Valretro_ApplicationInfo.AppInfo.Name,
                                       MessageBoxButton.OK, MessageBoxImage.Warning)
                    Exit Sub
                Else
                    GenerateElevs.ElevType = "Automatic"
                    GenerateElevs.Elev_Inc = PublicUnits.Unit.Elevation.Flex3.GetValFromForm(TxtBxElev.Text, UnitsGlobal)
                End If
            ElseIf RdBtnConservativeHt.IsChecked Then
                GenerateElevs.ElevType = "Mean Ht"
            Else
                GenerateElevs.ElevType = "Manual"
                ' The stored list is rebuilt from the grid rows in their current order, each value
                ' converted from display units back to stored units.
                Call GenerateElevs.Manual_List.Clear()
                For i = 0 To DisplayManualElev.Count - 1
                    With New ManualElev With {.Manual_List = PublicUnits.Unit.Elevation.Flex3.GetValFromForm(CType(DisplayManualElev.Item(i).Manual_List, String), UnitsGlobal, True)}
                        Call GenerateElevs.Manual_List.Add(.Manual_List)
                    End With
                Next
            End If
            ' Hiding rather than closing ends ShowDialog and returns control to LaunchForm.
            Me.Hide()
        Catch ex As Exception
            Call ZalsaDex.WPFError.ShowMessage(ex)
        End Try
    End Sub
    Private Sub BtnHelp_Click(sender As Object, e As RoutedEventArgs) Handles BtnHelp.Click
        ' Requests level 0 with the title included, so the help view opens with its own header
        ' above the three method sections.
        WPFOutput.ViewHelp(Title & "Components and Cladding Elevation Entry Help", Me.Help(0, False))
    End Sub
    Private Sub BtnCancel_Click(sender As Object, e As RoutedEventArgs) Handles BtnCancel.Click
        ' Nothing is written to GenerateElevs here, so only the change made while loading an empty
        ' manual list remains.
        Me.Hide()
    End Sub
    Private Sub Window_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        ' Acts only when the event data is of the cell-edit type; for any other event data TryCast
        ' yields Nothing and no handler is removed.
        Dim CellArgs As DataGridPreparingCellForEditEventArgs = TryCast(e, DataGridPreparingCellForEditEventArgs)
        If CellArgs IsNot Nothing Then
            RemoveHandler TryCast(CellArgs.EditingElement, TextBox).PreviewKeyDown, AddressOf DGC_OnPreviewKeyDown
        End If
    End Sub
    ''' <summary>
    ''' One grid row; its single Double is bound to the elevation column and holds the value in
    ''' display units.
    ''' </summary>
    Private Class ManualElev
        Property Manual_List As Double
    End Class
End Class

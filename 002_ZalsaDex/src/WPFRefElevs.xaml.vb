' A modal WPF dialog for viewing and editing the reference elevations held in GlobalVars.RefElevs.
' The constructor sets the unit label and then blocks in ShowDialog. While the dialog is open, the
' load routine fills the boxes from the stored values and the Save handler writes the parsed
' values back. Edit builds the dialog and returns Saved, which tells the caller whether the values
' were committed. Both radio captions are rebuilt whenever a text box changes.
Imports System.Windows
Imports System.Windows.Controls

Public Class WPFRefElevs
    ''' <summary>
    ''' Only a completed Save sets this to True, so Cancel or closing the window makes Edit return
    ''' False.
    ''' </summary>
    Public Property Saved As Boolean = False
    ''' <summary>
    ''' Shared and set by each constructor, it supplies the unit suffix for every label and both
    ''' radio captions.
    ''' </summary>
    Public Shared Property UnitLabel As String
    Private Sub WPFRefElevs_Load(sender As Object, e As RoutedEventArgs)
        Try
            Dim refelevs = GlobalVars.RefElevs
            ' The grade box is selected and focused so that typing replaces its value at once.
            TxtGrade.Text = PublicUnits.Unit.Length.Ft_m_3places.SendStrToForm(refelevs.Grade_Elev, False, False)
            TxtGrade.Select(0, TxtGrade.Text.Length)
            TxtGrade.Focus()

            LblGrade.Text = UnitLabel
            TxtRef.Text = PublicUnits.Unit.Length.Ft_m_3places.SendStrToForm(refelevs.Base_Dist, False, False)
            LblRef.Text = UnitLabel
            TxtEncl.Text = PublicUnits.Unit.Length.Ft_m_3places.SendStrToForm(refelevs.Encl_Elev, False, False)
            LblEncl.Text = UnitLabel
            RdPlantElev.IsChecked = refelevs.Plant_Elevs

            Call UpdatePlantEl()
            TxtGrade.ToolTip = refelevs.HelpGrade
            TxtEncl.ToolTip = refelevs.HelpLengthShielded
            TxtRef.ToolTip = refelevs.HelpDistFromGrade
            RdPlantElev.ToolTip = refelevs.HelpSiteElevations
            RdAbsoluteElev.ToolTip = refelevs.HelpAbsElevations
            ' This clears only the local reference; GlobalVars.RefElevs is left intact.
            refelevs = Nothing
        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try

    End Sub
    Private Sub BtnSave_Click(eventSender As Object, eventArgs As EventArgs) Handles BtnSave.Click
        Try
            ' All three values are parsed before any stored field is assigned, so if parsing
            ' throws, the catch runs and RefElevs keeps its old values.
            Dim baseDist = PublicUnits.Unit.Length.Ft_m_3places.GetValFromForm(TxtRef.Text)
            Dim enclElev = PublicUnits.Unit.Length.Ft_m_3places.GetValFromForm(TxtEncl.Text)
            Dim gradeElev = PublicUnits.Unit.Length.Ft_m_3places.GetValFromForm(TxtGrade.Text)
            Dim plantElevs = RdPlantElev.IsChecked.Value
            With GlobalVars.RefElevs
                .Base_Dist = baseDist
                .Encl_Elev = enclElev
                .Grade_Elev = gradeElev
                .Plant_Elevs = plantElevs
                ' Saved is set before Close because Edit reads it as soon as ShowDialog returns.
                Saved = True
                Me.Close()
            End With
        Catch ex As Exception
            ValretroBox.Show("Exception" & ex.Message, CStr(0), MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
        End Try
    End Sub

    Private Sub TextBoxesChanged(sender As Object, e As EventArgs) Handles TxtGrade.TextChanged, TxtRef.TextChanged, TxtEncl.TextChanged
        Call UpdatePlantEl()

    End Sub

    Private Sub TextBoxesLostFocus(sender As Object, e As RoutedEventArgs) Handles TxtGrade.LostFocus, TxtRef.LostFocus, TxtEncl.LostFocus
        Dim CurrTbox = CType(sender, TextBox)
        ' A blank box becomes "0.0", and a whole number such as "12" becomes "12.0".
        If CurrTbox.Text = "" Then CurrTbox.Text = "0.0"
        If Not CurrTbox.Text.Contains(".") Then CurrTbox.Text &= ".0"
    End Sub

    Private Sub BtnCancel_Click(eventSender As Object, eventArgs As EventArgs) Handles BtnCancel.Click
        Me.Close()
    End Sub
    Private Sub NumericInput_Handler(sender As Object, e As System.Windows.Input.KeyEventArgs)
        ' Keystrokes are filtered by TextBoxValidator.DoubleNoSign.
        TextBoxValidator.DoubleNoSign(sender, e)
    End Sub

    Public Sub New()
        InitializeComponent()
        UnitLabel = PublicUnits.Unit.Length.Ft_m_3places.Units()
        ' ShowDialog blocks until the window closes, so New returns only after the user is done.
        ShowDialog()
    End Sub

    Public Shared Function Edit() As Boolean
        Try
            Dim refElevs = New WPFRefElevs

            Return refElevs.Saved
        Catch ex As Exception
            WPFError.ShowMessage(ex)

            Return False
        End Try
    End Function
    Private Sub UpdatePlantEl()
        Try
            Dim PlantElStr As String
            ' Val reads leading digits and gives 0 for non-numeric text, and Str adds a leading
            ' space for non-negative results. For example, Ref "3.5" plus Grade "100.0" gives "
            ' 103.5".
            PlantElStr = Str(Val(TxtRef.Text) + Val(TxtGrade.Text))
            RdPlantElev.Content = "Plant Elevations:  Bottom of Structure is " & PlantElStr & " " & UnitLabel
            RdAbsoluteElev.Content = "Absolute Elevations: Bottom of Structure is 0 " & UnitLabel
        Catch ex As Exception
            ValretroBox.Show("Exception" & ex.Message, CStr(0), MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
        End Try
    End Sub

    Private Sub BtnHelp_Click(sender As Object, e As RoutedEventArgs) Handles BtnHelp.Click
        Dim Helptext As ClsOutput_Collection = GlobalVars.RefElevs.Help(0, HorizontalAlignment.Center)
        ' The window Title is used as the prefix of the help heading.
        WPFOutput.ViewHelp(Title & "Reference Elevation Help", Helptext)

    End Sub

End Class

' Lets the user set a building's arch radius, either from a rise (height) in automatic mode or
' typed directly in manual mode, checked against the arch width. LaunchForm stores the building
' and opens the window modally. The load handler fills the width and a starting rise derived from
' the stored radius. The text-change handlers check each box against half the width and enable
' Save only for valid input. Save converts the radius to English units and writes it back.
Imports ZalsaDex
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media

''' <summary>
''' Interaction logic for WPFArchRadius.xaml
''' </summary>
Partial Public Class WPFArchRadius : Inherits Window

    ''' <summary>
    ''' Backing field, overwritten each time CalculateRadius runs.
    ''' </summary>
    Dim _ArchedRadius As Double
    Private Property ArchedRadius As Double
        Get
            Return _ArchedRadius
        End Get
        Set(value As Double)
            _ArchedRadius = value
        End Set
    End Property

    ''' <summary>
    ''' The building whose Arched width and radius are read on load and updated on Save.
    ''' </summary>
    Private Property BuildWidth As ClsBuilding

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' The building must be assigned before ShowDialog, because the load handler reads
    ''' BuildWidth.Arched at once.
    ''' </summary>
    Sub LaunchForm(_BuildWidth As ClsBuilding)
        Me.BuildWidth = _BuildWidth
        ShowDialog()
    End Sub

    Private Sub WPFCalculateRadius_Load(sender As Object, e As RoutedEventArgs)

        ' Checking automatic runs the Checked handler, which clears both boxes, so the height is
        ' filled only after this line.
        RdBtnAutomatic.IsChecked = True

        tbWidth.Text = BuildWidth.Arched.W.DisplayUnit

        TBHeight.Text = Unit.Length.Ft_m_3places.SendStrToForm(CalcDepthInitial())

        LblHeightUnit.Content = Unit.Length.Ft_m_3places.UnitParenthesis
        LblWidthUnit.Content = Unit.Length.Ft_m_3places.UnitParenthesis
        LblRadiusUnit.Content = Unit.Length.Ft_m_3places.UnitParenthesis

        TBHeight.Focus()
        TBHeight.Select(0, TBHeight.Text.Length)
    End Sub

    ''' <summary>
    ''' Minimum value exceeded by:  
    '''        Arch rise 
    '''    OR  
    '''        Arch radius (so that every point on circle is distance R from the center, and the smallest radius found)
    ''' </summary>
    ''' <returns>R</returns>
    Private Function CalcDepthInitial() As Double
        ' The radius is clamped to half the width so the square root stays real, and the smaller
        ' root is the arc's rise. Example: W=24, R=13 gives root 5, d1=18, d2=8, so 8 is returned.
        Dim R As Double = BuildWidth.Arched.R
        Dim W As Double = BuildWidth.Arched.W.Feet

        If R < W / 2 Then R = W / 2
        Dim d1 As Double = (R + Math.Pow((Math.Pow(R, 2) - Math.Pow((0.5 * W), 2)), 0.5))
        Dim d2 As Double = (R - Math.Pow((Math.Pow(R, 2) - Math.Pow((0.5 * W), 2)), 0.5))
        Return Math.Min(d1, d2)

    End Function

    Private Function CalculateRadius(D As Double, W As Double) As Double
        ' The rise is capped at half the width (the semicircle case). Example: D=8, W=24 gives
        ' (64+144)/16=13. Callers pass only positive D, so there is no division by zero.
        If D > W / 2 Then D = W / 2 ' to avoid giving you negative value 

        ArchedRadius = (Math.Pow(D, 2) + Math.Pow((0.5 * W), 2)) / (2 * D)

        Return ArchedRadius
    End Function

    Private Sub BtnSave_Click(sender As Object, e As RoutedEventArgs) Handles BtnSave.Click
        Dim RaduisArc, width As Double
        ' Unparsable text leaves 0. A radius below half the width is not stored, but the window
        ' closes either way.
        Double.TryParse(TBRadius.Text, RaduisArc)
        Double.TryParse(TBWidth.Text, width)
        width = width / 2

        If RaduisArc >= width Then
            ' The displayed value is converted from the current unit system to English before
            ' storing.
            BuildWidth.Arched.R = Unit.Length.Ft_m_3places.Conversion(RaduisArc, UnitsGlobal, "ENGLISH")
        End If
        Me.Close()
    End Sub

    Private Sub RdBtnAutomaticManualChecked_Handler(sender As Object, e As RoutedEventArgs) Handles RdBtnAutomatic.Checked
        ' Both boxes are reset to read-only and gray, then the box for the active mode is
        ' reopened. Save stays off until a text handler accepts input.
        TBHeight.IsReadOnly = True
        TBRadius.IsReadOnly = True
        TBHeight.IsTabStop = False
        TBRadius.IsTabStop = False
        TBHeight.Text = ""
        TBRadius.Text = ""
        TBHeight.Background = Brushes.LightGray
        TBRadius.Background = Brushes.LightGray
        lblDError.Visibility = Visibility.Collapsed
        lblRError.Visibility = Visibility.Collapsed
        If RdBtnAutomatic.IsChecked Then
            TBHeight.IsReadOnly = False
            TBHeight.IsTabStop = True
            TBHeight.Background = Brushes.LightSkyBlue
            TBHeight.Focus()
        ElseIf RdBtnManual.IsChecked Then
            TBRadius.IsReadOnly = False
            TBRadius.IsTabStop = True
            TBRadius.Background = Brushes.LightSkyBlue
            TBRadius.Focus()
        End If
        BtnSave.IsEnabled = False
    End Sub

    Private Sub NumericInput_Handler(sender As Object, e As KeyEventArgs)
        TextBoxValidator.DoubleNoSign(sender, e)
    End Sub

    Private Sub TBHeight_TextChanged(sender As Object, e As TextChangedEventArgs) Handles TBHeight.TextChanged
        Try
            Dim archHeight, width As Double
            Double.TryParse(TBHeight.Text, archHeight)
            Double.TryParse(TBWidth.Text, width)
            width = width / 2
            TBHeight.Background = Brushes.LightSkyBlue
            lblDError.Visibility = Visibility.Collapsed
            BtnSave.IsEnabled = False
            TBRadius.Text = ""
            ' A rise above half the width cannot belong to a circular arc, so it is flagged. A
            ' zero or blank rise just leaves the radius empty.
            If archHeight > width Then
                TBHeight.Background = Brushes.Red
                lblDError.Visibility = Visibility.Visible
            ElseIf archHeight > 0 Then
                ' Writing TBRadius fires its handler, which acts only in manual mode, so computed
                ' values are not rechecked there.
                TBRadius.Text = FormatNumber(CalculateRadius(archHeight, width * 2), 3, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
                BtnSave.IsEnabled = True
            End If
        Catch ex As Exception

        End Try
    End Sub

    ' seting it so that the radius errors blocks are invisible
    Private Sub TBRadius_TextChanged(sender As Object, e As TextChangedEventArgs) Handles TBRadius.TextChanged
        ' A null check state counts as manual. A radius shorter than half the width cannot span
        ' the width, so Save stays disabled.
        If RdBtnManual.IsChecked.GetValueOrDefault(True) Then
            Try
                Dim ArchR, width As Double
                Double.TryParse(TBRadius.Text, ArchR)
                Double.TryParse(TBWidth.Text, width)
                width = width / 2
                TBRadius.Background = Brushes.LightSkyBlue
                lblRError.Visibility = Visibility.Collapsed
                BtnSave.IsEnabled = False
                TBHeight.Text = ""
                If ArchR < width Then
                    TBRadius.Background = Brushes.Red
                    lblRError.Visibility = Visibility.Visible
                ElseIf ArchR >= width Then
                    BtnSave.IsEnabled = True
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub
End Class

' Code-behind for a WPF button panel; each click only raises a matching event for the host to
' handle. The analyze button's enabled state is a dependency property built from two independent
' flags, so either caller can disable it without the other turning it back on. ButtonsUpdate sets
' visibility from PublicConst.IsLiftSys and the license level. Setting DataContext to the control
' itself lets bindings inside it resolve against these properties.
Imports System.Windows

Public Class UCEyeshotLugPanelAnalysis : Implements ComponentModel.INotifyPropertyChanged

    Public Event OkMethod As EventHandler
    Public Event ReturnToLiftMethod As EventHandler
    Public Event AnalyzeLugMethod As EventHandler
    Public Event LiftMethod As EventHandler
    Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler Implements ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Registered without metadata, so its value is False until either setter runs, even though
    ''' both backing fields start as True.
    ''' </summary>
    Public Shared ReadOnly AnalyzeLugEnabledProperty As DependencyProperty = DependencyProperty.Register("AnalyzeLugEnabled", GetType(Boolean), GetType(UCEyeshotLugPanelAnalysis))
    Private _analyzeLugBaseEnabled As Boolean = True
    Private _analyzeLugEnabled As Boolean = True

    Public Shared ReadOnly AnalyzeLugToolTipProperty As DependencyProperty = DependencyProperty.Register("AnalyzeLugToolTip", GetType(String), GetType(UCEyeshotLugPanelAnalysis))

    ''' <summary>
    ''' Stored value is the AND of both flags. With the base flag False and the lug flag True it
    ''' stays False, and it turns True only when both are True.
    ''' </summary>
    Public Sub AnalyzeLugBaseEnabled(value As Boolean)
        _analyzeLugBaseEnabled = value
        MyBase.SetValue(AnalyzeLugEnabledProperty, _analyzeLugBaseEnabled AndAlso _analyzeLugEnabled)
    End Sub

    Public Sub AnalyzeLugEnabled(value As Boolean)
        _analyzeLugEnabled = value
        MyBase.SetValue(AnalyzeLugEnabledProperty, _analyzeLugBaseEnabled AndAlso _analyzeLugEnabled)
    End Sub

    Public Property AnalyzeLugToolTip As String
        Get
            Return CStr(GetValue(AnalyzeLugToolTipProperty))
        End Get
        Set(value As String)
            SetValue(AnalyzeLugToolTipProperty, value)
        End Set
    End Property

    Private Sub ButtonOk_Click(sender As Object, e As RoutedEventArgs) Handles ButtonOk.Click
        RaiseEvent OkMethod(Me, EventArgs.Empty)
    End Sub

    Private Sub ButtonReturnToLift_Click(sender As Object, e As RoutedEventArgs) Handles ButtonReturnToLift.Click
        RaiseEvent ReturnToLiftMethod(Me, EventArgs.Empty)
    End Sub

    Private Sub ButtonAnalysis_Click(sender As Object, e As RoutedEventArgs) Handles ButtonAnalysis.Click
        RaiseEvent AnalyzeLugMethod(Me, EventArgs.Empty)
    End Sub

    Private Sub BtnExitToMenu_Click(sender As Object, e As RoutedEventArgs) Handles ButtonExitToMainMenu.Click
        RaiseEvent LiftMethod(Me, EventArgs.Empty)
    End Sub

    Public Sub New()
        InitializeComponent
        DataContext = Me
    End Sub
    ''' <summary>
    ''' The OK button is always collapsed, Return-to-lift shows only on lift systems, and Analysis
    ''' shows only elsewhere. Exit-to-menu needs a non-lift system and a license level other than
    ''' "Standard". Call this again after either condition changes.
    ''' </summary>
    Public Sub ButtonsUpdate()
        ButtonOk.Visibility = Visibility.Collapsed
        ButtonReturnToLift.Visibility = PublicConst.IsLiftSys.ToVisibility
        ButtonExitToMainMenu.Visibility = (Not PublicConst.IsLiftSys AndAlso Not SecurityLibrary.LicenseLevel.In("Standard")).ToVisibility
        ButtonAnalysis.Visibility = (Not PublicConst.IsLiftSys).ToVisibility

    End Sub
End Class

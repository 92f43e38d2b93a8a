' Runs one of three StackSys analyses on a BackgroundWorker while showing a scrolling log of
' progress messages, and leaves the result in Output. The caller sets the analysis flags, StackSys
' and StartBGWorker before the window loads. Loading builds the worker, wires its handlers and
' starts it. Messages enter through the shared Update, pass to AddNew on the window held in
' GlobalValretroStack.Progress, and come back through ReportProgress to ProgressChanged, which
' appends them to the bound ProgressText. When the work finishes, the window hides instead of
' closing.
Imports System.ComponentModel
Imports System.Windows

Public Class WPFProgress : Inherits Window : Implements INotifyPropertyChanged
    Private Property BgWorker As New BackgroundWorker              'Runs background worker
    Public Property DampPadEst As Boolean
    Public Property Retirement As Boolean
    Public Property LiftAnal As Boolean = False
    Public Property StartBGWorker As Boolean = False
    Public Property Output As New ClsOutput_Collection
    Public Property StackSys As ClsStackSys

    Private _ProgressText As String

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Public Property ProgressText As String
        Get
            Return _ProgressText
        End Get
        Set(ByVal value As String)
            _ProgressText = value
            NotifyPropertyChanged("ProgressText")
        End Set
    End Property

    Private Sub NotifyPropertyChanged(ByVal info As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(info))
    End Sub

    Sub New()
        InitializeComponent()
    End Sub

    Private Sub FrmProgress_Load(sender As Object, e As EventArgs) Handles MyBase.Loaded
        ' Replaces the worker built by the property initializer, so the handlers attached below
        ' belong to this instance and Window_Closed detaches them from it.
        BgWorker = New BackgroundWorker With {
            .WorkerSupportsCancellation = True,
            .WorkerReportsProgress = True
        }
        AddHandler BgWorker.DoWork, AddressOf BgWorker_DoWork
        AddHandler BgWorker.RunWorkerCompleted, AddressOf BgWorker_RunWorkerCompleted
        AddHandler BgWorker.ProgressChanged, AddressOf BgWorker_ProgressChanged

        ' Without StartBGWorker no analysis runs, and the window only displays messages.
        If StartBGWorker Then
            BgWorker.RunWorkerAsync()
        End If
    End Sub

    Private Sub Window_Closed(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Closed
        RemoveHandler BgWorker.DoWork, AddressOf BgWorker_DoWork
        RemoveHandler BgWorker.RunWorkerCompleted, AddressOf BgWorker_RunWorkerCompleted
        RemoveHandler BgWorker.ProgressChanged, AddressOf BgWorker_ProgressChanged
    End Sub

    Private Sub BgWorker_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs)
        Try
            ' LiftAnal wins over Retirement, and the main analysis runs only when both are False.
            ' DoWork runs off the UI thread, so the error box is marshalled through the
            ' application dispatcher. After an exception, Output keeps its previous value.
            If LiftAnal Then
                Output = StackSys.AnalysisLift()
            ElseIf Retirement Then
                Output = StackSys.AnalysisRetirement()
            Else
                Output = StackSys.AnalysisMain(DampPadEst, False)
            End If
        Catch ex As Exception
            System.Windows.Application.Current.Dispatcher.Invoke(Sub() WPFError.ShowMessage(ex))
        End Try
    End Sub

    Private Sub BgWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs)
        ' Hide leaves the window open, so the handler removal in Window_Closed does not run at
        ' this point.
        Call Me.Hide()
    End Sub

    Private Sub BgWorker_ProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs)
        ' Once cancellation is requested, later messages are dropped from the display, although
        ' AddNew has already logged them.
        If BgWorker.CancellationPending = False Then
            ' The ProgressText setter raises PropertyChanged, so bound text refreshes with each
            ' appended line.
            ProgressText += e.UserState + Environment.NewLine
        End If
    End Sub

    ''' <summary>
    ''' Silently does nothing during a batch process or when no progress window is registered.
    ''' </summary>
    Public Shared Sub Update(Desc As String)
        If BatchTools.IsBatchProcess = False Then
            If GlobalValretroStack.Progress IsNot Nothing Then
                GlobalValretroStack.Progress.AddNew(Desc)
            End If
        End If
    End Sub

    Private Sub AddNew(Desc As String)
        ' Messages reach the window only while the worker is running, but every message is still
        ' written to the log.
        If BgWorker.IsBusy = True Then
            BgWorker.ReportProgress(0, Desc)
        End If
        ValretroLogAppend(Desc, False)
    End Sub

    Private Sub ProgressTextBox_TextChanged(sender As Object, e As Controls.TextChangedEventArgs) Handles ProgressTextBox.TextChanged
        ' Keeps the newest appended line in view.
        ProgressTextBox.ScrollToEnd()
    End Sub

End Class

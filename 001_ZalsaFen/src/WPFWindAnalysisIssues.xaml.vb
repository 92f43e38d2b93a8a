' Lists global validation issues as numbered, clickable toggle buttons in the Warnings panel, and
' shows the window modally only when such issues exist. LaunchForm calls CheckWarnings, which
' revalidates the model and rebuilds the panel, with severity 0 items first and then severity 1
' items. Clicking an item runs that error's Edit delegate and then rebuilds the whole list.
' ClickHandlers records each attached handler so the next rebuild can detach it.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media

Public Class WPFWindAnalysisIssues
    ''' <summary>
    ''' LaunchForm sets this True before showing the dialog, and only BtnAnalysis resets it, so any
    ''' other way of closing leaves it True.
    ''' </summary>
    Public Property FormCancelled As Boolean = False

    Private errorsAdded As List(Of ZalsaDex.CustomErrorType)
    Private ClickHandlers As New Dictionary(Of ToggleButton, RoutedEventHandler)

    Private Sub BtnAnalysis_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles BtnAnalysis.Click
        Try
            FormCancelled = False
            Me.Close()
        Catch ex As Exception
            ZalsaDex.WPFError.ShowMessage(ex)
        End Try
    End Sub


    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub


    Public Sub LaunchForm()

        CheckWarnings()

        'Check if there are major global errors
        Dim HasMajorErrors As Boolean = ZalsaDex.ValidationClass.AllErrors.Any(Function(x) x.Severity.In(0, 1) AndAlso x.GlobalValidation)


        ' When no global error has severity 0 or 1, the window is never shown and FormCancelled
        ' keeps its prior value.
        If HasMajorErrors Then

            FormCancelled = True

            Me.ShowDialog()
        End If

    End Sub


    ''' <summary>
    ''' Counters is ByRef so numbering carries across both severity passes, and it advances only
    ''' when an item is actually added.
    ''' </summary>
    Private Sub CheckWarningItem(ByVal errorItem As ZalsaDex.CustomErrorType, ByRef Counters As Integer)

        'Is error not added
        Dim errorSeverity As ZalsaDex.Severity = errorItem.Severity
        Dim errorText As String = errorItem.ValidationMessage

        Dim ItemText As String = Counters.ToString + ". " + errorSeverity.ToString + ": " + errorText

        Dim ItemColor = If(errorSeverity = ZalsaDex.Severity.Red, Brushes.Red, Brushes.DarkGoldenrod)
        Dim ItemButton As New Primitives.ToggleButton With {.Content = ItemText, .Foreground = ItemColor}

        ' Red items are always added. Any other item is skipped when an added item has the same
        ' severity, message and source type, and either the same source or a different source with
        ' the same IParent.Parent. For example, two severity-1 warnings with one message from
        ' sibling sources show once.
        If Not errorsAdded.Any(Function(x) errorSeverity <> ZalsaDex.Severity.Red AndAlso x.Severity = errorSeverity AndAlso x.ValidationMessage = errorText AndAlso x.Source.GetType() = errorItem.Source.GetType() AndAlso ((Not ReferenceEquals(x.Source, errorItem.Source) AndAlso CType(x.Source, ZalsaDex.IParent)?.Parent Is CType(errorItem.Source, ZalsaDex.IParent)?.Parent) OrElse ReferenceEquals(x.Source, errorItem.Source))) Then

            errorsAdded.Add(errorItem)

            ' The lambda captures this errorItem, so each button runs its own error's Edit.
            Dim ClickHandler As New RoutedEventHandler(Sub(Sender, eventArgs) UpdateCheckWarnings(errorItem.Edit))
            ClickHandlers.Add(ItemButton, ClickHandler)

            AddHandler ItemButton.Click, ClickHandler
            Warnings.Children.Add(ItemButton)


            Counters += 1
        End If

    End Sub

    Private Sub UpdateCheckWarnings(ByVal edit1 As ZalsaDex.CustomErrorType.EditDelegate)
        edit1.Invoke()

        CheckWarnings()

    End Sub


    Private Sub CheckWarnings()

        errorsAdded = New List(Of ZalsaDex.CustomErrorType)

        ' Detaches every handler from the previous rebuild, so ClickHandlers afterwards holds only
        ' buttons that are currently shown.
        For Each kvp In ClickHandlers
            RemoveHandler kvp.Key.Click, kvp.Value
        Next
        ClickHandlers.Clear()

        Warnings.Children.Clear()
        errorsAdded.Clear()

        ' Validation runs before AllErrors is read, so the list reflects any edit just made.
        ZalsaDex.ValidationClass.ValidateMaster(MainMenuGlobal.ASCE, MainMenuGlobal.ASCE.Standards.CurrentItem, MainMenuGlobal.ASCE.Standard.Structure)

        Dim Counters As Integer = 1

        For Each item In ZalsaDex.ValidationClass.AllErrors.Where(Function(x) x.Severity = 0 AndAlso x.GlobalValidation)

            CheckWarningItem(item, Counters)

        Next


        For Each item In ZalsaDex.ValidationClass.AllErrors.Where(Function(x) x.Severity = 1 AndAlso x.GlobalValidation)

            CheckWarningItem(item, Counters)

        Next

        ' A placeholder line replaces an empty panel.
        If errorsAdded.Count = 0 Then
            Dim ItemText As New TextBlock With {.Text = "No Current Issues", .HorizontalAlignment = HorizontalAlignment.Center}

            Warnings.Children.Add(ItemText)
        End If

    End Sub


End Class

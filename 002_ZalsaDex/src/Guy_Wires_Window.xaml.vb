' Opens a modal window for guy-wire input, with parameter, deadman and guy-wire grids all bound to
' a clone of the caller's settings. Changes reach the caller only when Save closes the window: the
' constructor then sorts the guy sets and copies the clone back. Edit reports whether that
' happened. The help text and the guy hardware printout are built from the same clone.
Option Explicit On

Imports System.Windows

Public Class WPFGuyWires

    Private Property Saved As Boolean = False
    Private Property Help As ClsOutput_Collection = New ClsOutput_Collection
    Private Property FormSettings As ClsGuySys

    Sub New(ByRef InputClass As IUserInput)

        ' This call is required by the designer.
        InitializeComponent()

        ' The grids edit this copy, so closing the window without saving leaves the caller's
        ' object unchanged.
        FormSettings = InputClass.Clone

        BuildUIUC(FormSettings, GridUCSettings, "Parameters", "Description", "Value", "Units", True, False, True, False)

        Dim tmp = FormSettings.DMSets
        tmp.UpdateDescriptionsAndCount()
        BuildDG(tmp, GridUCDeadmen, False, True)

        Dim tmp2 = FormSettings.GuySets
        BuildDG(tmp2, GridUCGuyWires, False, True)

        'Help
        Me.Help.Add({FormSettings.Help(0, HorizontalAlignment.Center),
                     Blank,
                     HelpBuilders.Help(FormSettings.DMSets, 0, HorizontalAlignment.Center),
                     Blank,
                     HelpBuilders.Help(tmp2, 0, HorizontalAlignment.Center)
                                      })


        'Apply DataBinding
        ZalsaDex.SaveButtonBinding(Me.SaveButton, New Object() {tmp, tmp2})

        ' ShowDialog blocks the constructor until the window closes, and the lines below depend on
        ' Saved being settled by then.
        Me.ShowDialog()

        If Not Saved Then Exit Sub

        ' The guy sets are sorted only on save, just before the clone's values are written back
        ' into InputClass.
        tmp2.SortDescending()
        InputClass.UpdateFrom(FormSettings, True)

    End Sub

    Public Shared Function Edit(ByRef InputClass As IUserInput) As Boolean
        Dim x As New WPFGuyWires(InputClass)
        ' The whole dialog has already run inside the constructor, so Saved is final when it is
        ' read here.
        Edit = x.Saved
    End Function

    Private Sub SaveButton_Click(sender As Object, e As RoutedEventArgs) Handles SaveButton.Click

        Me.Saved = True
        Me.Close()

    End Sub

    Private Sub HelpButton_Click(sender As Object, e As RoutedEventArgs) Handles HelpButton.Click

        WPFOutput.ViewHelp("Help", Me.Help)

    End Sub

    Private Sub GuyHardwareButton_Click(sender As Object, e As RoutedEventArgs) Handles GuyHardwareButton.Click

        Try
            Dim prnt As New ClsPrintGuyHardware
            prnt.PrintGuyWireHardware(FormSettings)
        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try

    End Sub

End Class

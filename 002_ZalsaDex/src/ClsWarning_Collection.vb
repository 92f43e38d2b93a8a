' Keeps a list of named warning groups, drops additions that match an existing group, and turns
' the stored groups into colored output lines. Each Add overload funnels into the IEnumerable
' version, so single strings and merged collections follow the same duplicate rule.
Imports System.Windows

<Serializable>
Public Class ClsWarning_Collection
    Inherits List(Of ClsWarning)

    Public Sub Add(Name As String, Warnings As IEnumerable(Of String), IsError As Boolean)
        ' Adds only when every existing entry has both a different name and a different message
        ' sequence, so repeating either one drops the group; an empty list always accepts.
        If Me.All(Function(warning) warning.Name <> Name AndAlso
                                Not warning.Warnings.SequenceEqual(Warnings.ToList)
                  ) Then
            MyBase.Add(New ClsWarning(Name, Warnings.ToList, IsError))
        End If
    End Sub

    Public Sub Add(Name As String, Warnings As String, IsError As Boolean)
        Me.Add(Name, {Warnings}.ToList, IsError)
    End Sub

    Public Sub Add(Warnings As ClsWarning_Collection)
        For Each w In Warnings
            Me.Add(w.Name, w.Warnings, w.IsError)
        Next
    End Sub

    Public Function Generate_Output(Align As HorizontalAlignment) As ClsOutput_Collection
        If Me.Count = 0 Then
            Return New ClsOutput_Collection
        Else
            Dim t = New ClsOutput_Collection
            For Each w In Me
                ' Errors print in red and others in goldenrod, one output line per message.
                Dim Color = If(w.IsError, Windows.Media.Colors.Red, Windows.Media.Colors.Goldenrod)
                For Each info In w.Warnings
                    t.AddLineMulti(info,
                                   Color,
                                   Align,
                                   12,
                                   General.HTMLFontStyle.Regular,
                                   105)
                Next
            Next
            Return t
        End If
    End Function
End Class

''' <summary>
''' Holds one or two stack analyses that share one ClsDynMode. The arrangement "Group" expands into
''' both a Group and a Single entry, and any other string gives a single entry named by that string.
''' FindWorstCase picks the entry with the largest deflection in inches. Output explains that choice
''' and lists each deflection, but only when more than one entry exists.
''' </summary>
<Serializable>
Public Class StackArrangementCollection
    Inherits List(Of StackArrangement)


    Public Sub New()
    End Sub
    Public Sub New(_StackArrangement As StackArrangement)
        Add(_StackArrangement)
    End Sub

    ''' <summary>
    ''' Every entry gets fresh, empty output collections, but all entries receive the same DynMode
    ''' instance.
    ''' </summary>
    Public Sub New(Arrangement As String, DynMode As ClsDynMode)

        Dim List As List(Of String)

        If Arrangement <> "Group" Then
            List = New List(Of String)
            List.Add(Arrangement)
        Else
            List = New List(Of String)
            List.Add("Group")
            List.Add("Single")
        End If

        Clear()
        For Each Stack In List
            Add(New StackArrangement(Stack, New ClsOutput_Collection, New ClsOutput_Collection, DynMode))
        Next
    End Sub

    ''' <summary>
    ''' The comparison is strict, so on a tie the earlier entry is kept, and if every deflection is
    ''' zero or less, Item(0) is returned. For example, Group at 1.2 in and Single at 1.5 in gives
    ''' Single.
    ''' </summary>
    Public Function FindWorstCase() As StackArrangement
        If Count = 0 Then
            Return Nothing
        ElseIf Count = 1 Then
            Return Item(0)
        End If

        Dim deflOverall As Double = 0
        Dim WorstCase As StackArrangement = Item(0)

        For Each Stack As StackArrangement In Me
            If Stack.DynMode.Deflection.Inches > deflOverall Then
                deflOverall = Stack.DynMode.Deflection.Inches.Value
                WorstCase = Stack
            End If
        Next
        Return WorstCase
    End Function

    ''' <summary>
    ''' With zero or one entry this returns an empty collection, so the note and the deflection list
    ''' appear only after a Group expansion.
    ''' </summary>
    Public Function Output() As ClsOutput_Collection
        If Count <= 1 Then
            Return New ClsOutput_Collection
        Else
            Dim Out As New ClsOutput_Collection
            Out.AddLine(String.Format("This stack was designated to be in a group arrangement, but a group of stacks will behave as a Single stack in some wind directions; Therefore, the analysis has been ran as a Single AND a Group, and the worst case was determined to be {0}. The worst case results are being shown.", FindWorstCase.Arrangement), Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            Out.AddBlank()
            For Each Stack As StackArrangement In Me
                Out.Add(Stack.Deflection)
            Next
            Return Out
        End If
    End Function

End Class

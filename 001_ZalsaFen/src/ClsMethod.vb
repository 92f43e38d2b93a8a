' Represents one selectable method: its display name, tooltip, aliases and a criteria collection.
' Whether that collection is valid drives both the red or green brush and IsFailing.
Imports System.ComponentModel
Imports System.Windows.Media
Imports ZalsaDex
<Serializable()> Public Class ClsMethod
    Public Property Name As String
    Public Property ToolTip As String
    Public Property Aliases As List(Of String)
    Public ReadOnly Property Conditions As String
        Get
            ' Joins the criteria results with "#" and skips Nothing entries, so {"A", Nothing,
            ' "B"} gives "A#B". If Results is itself Nothing, the property returns Nothing.
            Return MethodCriteriaCol.Results?.Aggregate(Of String)("", Function(current, Result) If(current <> "", If(Result IsNot Nothing, current & "#" & Result, current), Result))
        End Get
    End Property
    Public Property MethodCriteriaCol As ClsMethodCriteriaCollection
    Public ReadOnly Property ForegroundColor As SolidColorBrush
        Get
            Return If(MethodCriteriaCol.IsValid = False, Brushes.Red, Brushes.Green)
        End Get
    End Property
    Public ReadOnly Property IsFailing As Boolean
        Get
            Return MethodCriteriaCol.IsValid = False
        End Get
    End Property
    Public Sub New()
        Aliases = New List(Of String)
        Name = ""
    End Sub

    Public Function MatchAliasOrName(matchName As String) As Boolean
        ' Both sides are lower-cased, so the match ignores case. Name is checked first and aliases
        ' only if it differs.
        Return If(Name.ToLower = matchName.ToLower, True, Aliases.Count > 0 AndAlso Aliases.Any(Function(item) item.ToLower = matchName.ToLower))
    End Function
End Class

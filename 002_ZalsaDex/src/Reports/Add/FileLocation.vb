' Header variant whose HTML output is a div with the id "File Location", the same text JScriptID
' returns. It inherits every other output format from Header.
Imports MigraDoc.DocumentObjectModel
Imports System.Text
Namespace Reports.Add

    <Serializable()>
    Public Class FileLocation
        Inherits Header

        Public Sub New() 'Blank constructor
        End Sub

        Overrides ReadOnly Property JScriptID As String
            Get
                Return "File Location"
            End Get
        End Property

        Public Overrides Sub HTMLLineAdd(ByRef htmlSB As StringBuilder)
            ' A TextSize of zero or less falls back to 12.
            htmlSB?.Append($"<div class=""pre"" id=""File Location""{Html.HTMLInlineStyle(Alignment, TextColor, Convert.ToSingle(If(TextSize <= 0, 12.0, TextSize)), TextStyle)}>{Html.AddFormattingTags(TextStyle, Description)}</div>{Environment.NewLine}")
        End Sub
    End Class
End Namespace

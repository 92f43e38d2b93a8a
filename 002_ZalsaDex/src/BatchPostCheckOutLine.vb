''' <summary>
''' Holds one numeric output entry, its key split on pipe, underscore and period into columns; a
''' non-numeric value leaves both properties unset. JoinExtraKeys pipe-joins the non-blank columns
''' from GroupLevel on into column GroupLevel-1, in place.
''' </summary>
<Serializable>
Public Class BatchPostCheckOutLine
    Public Property Keys As String()
    Public Property Value As Object

    Public Sub New()
    End Sub

    Public Sub New(checkOutKey As String, checkOutValue As Object)
        If Not IsNumeric(checkOutValue) Then Exit Sub
        Keys = checkOutKey.Split("|"c, "_"c, "."c)
        Value = checkOutValue
    End Sub

    Public Sub JoinExtraKeys(GroupLevel As Integer)
        If Keys.Count <= GroupLevel Then Exit Sub
        Dim Key = Keys(GroupLevel - 1)
        For i = GroupLevel To Keys.Count - 1
            If Not IsBlank(Keys(i)) Then Key &= "|" & Keys(i)
        Next
        If Not IsBlank(Key) Then Keys(GroupLevel - 1) = Key
    End Sub

End Class

''' <summary>
''' Combines method criteria, merging their result lines and judging validity as every criterion
''' passing or any one passing, per AllCriteriaMustBeMet.
''' </summary>
<Serializable()>
Public Class ClsMethodCriteriaCollection
    Inherits List(Of ClsMethodCriteria)

#Region "Propriétés"
    Public Property AllCriteriaMustBeMet As Boolean = True
    Public ReadOnly Property Results As List(Of String)
        Get
            If Me.Count > 0 Then
                Dim myResults = New List(Of String)

                For Each cr In Me
                    ' Descriptions head each criterion's results only when there are two or more
                    ' criteria.
                    If Me.Count > 1 Then
                        myResults.Add(cr.Description)
                    End If
                    myResults.AddRange(cr.Results)
                Next

                Return myResults
            Else
                ' An empty collection gives Nothing rather than an empty list.
                Return Nothing
            End If
        End Get
    End Property
    Public ReadOnly Property IsValid As Boolean
        Get
            ' With no criteria, Any gives False but All gives True, so this flag decides an empty
            ' collection's validity.
            If AllCriteriaMustBeMet = False Then
                Return Me.Any(Function(x) x(""))
            Else
                Return Me.All(Function(x) x(""))
            End If
        End Get
    End Property
#End Region

End Class

''' <summary>
''' Holds items keyed by string in All, which starts as an empty dictionary, and tracks one Current
''' item. Setting Name stores it and then makes Current the first Possible item whose Name matches,
''' throwing if none does. Possible returns All unless a subclass overrides it to filter, in which
''' case that lookup searches only the filtered items.
''' </summary>
Public Class ValretroCollection(Of T As IValretroCollectionItem)

    Public Sub New()
        Me.All = New Dictionary(Of String, T)
    End Sub

    Private _Name As String
    Public Property Name As String
        Get
            Return _Name
        End Get
        Set(value As String)
            _Name = value
            Me.Current = Me.Possible.Values.First(Function(x) x.Name = value)
        End Set
    End Property

    Private _All As Dictionary(Of String, T)
    Public Property All As Dictionary(Of String, T)
        Get
            Return _All
        End Get
        Set(value As Dictionary(Of String, T))
            _All = value
        End Set
    End Property

    Private _Current As T
    Public Property Current As T
        Get
            Return _Current
        End Get
        Set(value As T)
            _Current = value
        End Set
    End Property

    'Possible is for those ValretroCollections that conditionally filter their items into Possible, such as LocationCollection
    Public Overridable ReadOnly Property Possible As Dictionary(Of String, T)
        Get
            Return Me.All
        End Get
    End Property

End Class

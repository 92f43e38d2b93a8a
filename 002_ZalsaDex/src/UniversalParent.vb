' this is to allow the addition of parameters in IParent
<Serializable()>
Public Class UniversalParent
    Implements IParent

    ''' <summary>
    ''' Not serialized, so after deserialization Parent is Nothing until it is reassigned.
    ''' </summary>
    <NonSerialized()> Private _parent As Object
    Public Overridable Property Parent As Object Implements IParent.Parent
        Get
            Return _parent
        End Get
        Set(Value As Object)
            _parent = Value
            ' Setting the parent also makes this object the Parent of its own IParent-typed
            ' properties, so links spread downward.
            SetParentProperties(Me)
        End Set
    End Property
    Public Function GetParentRoot() As IParentRoot Implements IParent.GetParentRoot
        ' Climbs through parents until an IParentRoot is found; returns Nothing if none is found.
        Return FindParent(Of IParentRoot)(Me)
    End Function
End Class

<Serializable()>
Public Class ParentCollection(Of T)
    Inherits ObjectModel.Collection(Of T)
    Implements IParent

    <NonSerialized()> Private _parent As Object
    Public Overridable Property Parent As Object Implements IParent.Parent
        Get
            Return _parent
        End Get
        Set(Value As Object)
            _parent = Value
            SetParentProperties(Me)
        End Set
    End Property
    Public Function GetParentRoot() As IParentRoot Implements IParent.GetParentRoot
        Return FindParent(Of IParentRoot)(Me)
    End Function

    ''' <summary>
    ''' Add and Insert both route here, so each IParent item gets this collection as Parent before
    ''' it is stored; AddRange relies on this.
    ''' </summary>
    Protected Overrides Sub InsertItem(index As Integer, item As T)
        If TypeOf item Is IParent Then
            DirectCast(CType(item, Object), IParent).Parent = Me
        End If
        MyBase.InsertItem(index, item)
    End Sub
    Public Sub AddRange(list As IEnumerable(Of T))
        ' A Nothing list throws on enumeration.
        For Each listItem As T In list
            MyBase.Add(listItem)
        Next
    End Sub
End Class

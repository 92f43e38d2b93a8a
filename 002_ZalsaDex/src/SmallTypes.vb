''' <summary>
''' Base class of the report items.
''' </summary>
<Serializable>
Public Class ValretroObject
End Class

''' <summary>
''' Names the section heading of a property. Nothing reads the text, so it is not kept.
''' </summary>
<AttributeUsage(AttributeTargets.Property)>
Public Class HeaderAttribute
    Inherits Attribute
    Public Sub New(text As String)
    End Sub
End Class

''' <summary>
''' Marks a property whose values come from a catalogue table, looked up by key column. Nothing
''' reads the table and column names, so they are not kept.
''' </summary>
<AttributeUsage(AttributeTargets.Property)>
Public Class DynamicPropertyWithCollection
    Inherits Attribute
    Public Sub New(tableName As String, keyColumn As String, valueColumn As String)
    End Sub
End Class

Public Interface IParentRoot
End Interface

''' <summary>
''' A configuration whose edit window is modal; ValidationClass reopens it for its measurement errors.
''' </summary>
Public MustInherit Class PipeItemConfig
    Inherits WPFNotificationsBase
End Class

''' <summary>
''' Member end that the cone check reads its forces at: the end joint (2), as the breach check does.
''' </summary>
Public Enum enumMemberType
    Cone = 2
End Enum

''' <summary>
''' An elevation at which a list of elevation items is broken out; ListBreakPoints holds those in use.
''' </summary>
Public Class BreakPoint
    Public Shared Property ListBreakPoints As New List(Of BreakPoint)
End Class

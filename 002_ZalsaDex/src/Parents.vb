' Links child objects back to their owners and walks those links upward. SetParentProperties first
' points every IParent item of an enumerable source at the source. It then uses reflection to set
' Parent on the value of each IParent-typed property. GetParent checks only the direct parent,
' while FindParent climbs the chain. The Parent setters in UniversalParent and ParentCollection
' call SetParentProperties again, so linking one object cascades down its subtree.
Imports System.Reflection
Public Module Parents
    ''' <summary>
    ''' A source that is not enumerable is ignored; an exception during enumeration is swallowed,
    ''' and items already visited keep their new parent.
    ''' </summary>
    Private Sub SetParentEnumerable(sourceObject As Object, parent As Object)
        Try
            Dim objList As Collections.IEnumerable = TryCast(sourceObject, Collections.IEnumerable)
            If objList IsNot Nothing Then
                For Each objItem As Object In objList
                    Dim validatableItem As IParent = TryCast(objItem, IParent)
                    If validatableItem IsNot Nothing Then
                        validatableItem.Parent = parent
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Sub SetParentProperties(source As Object)
        'Handles reverse parent setting on list items being added
        SetParentEnumerable(source, source)

        Dim propsToExclude = {"parent", "Parent", "ParentUnit", "Item", "System.Collections.IList.Item"}
        Dim attributeFilter = {GetType(NoParent)}
        Dim typeFilter = {GetType(UIEntry), GetType(RiserDims.ClsRiserDims)}
        Dim props = Extensions.GetFilteredProperties(source, propsToExclude, attributeFilter, typeFilter, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public, False)

        For Each prop In props
            ' Each property sits in its own Try, so a failing getter skips only that property.
            ' Indexed properties, "Item" and any name starting with "Parent" in any letter case
            ' are skipped, for example "ParentUnit" or "PARENTX".
            Try
                Dim propType As Type = prop.propertyType

                'Only set associated properties through those that are not indexed and not "Item" 
                If prop.GetIndexParameters().Length > 0 OrElse prop.Name = "Item" OrElse prop.Name.Length >= 6 AndAlso prop.Name.ToUpper.Substring(0, 6) = "PARENT" Then
                    Continue For
                End If

                'Only set parent for object inheriting IParent
                If GetType(IParent).IsAssignableFrom(propType) Then
                    ' The declared property type decides, so a property typed Object that holds an
                    ' IParent is not linked.
                    Dim parentItem As IParent = CType(prop.getvalue(source, Nothing), IParent)
                    If parentItem Is Nothing Then
                        Continue For
                    Else
                        ' For UniversalParent or ParentCollection values, this assignment
                        ' re-enters SetParentProperties on the child, which makes the walk
                        ' recursive.
                        parentItem.Parent = source
                    End If
                End If
            Catch ex As Exception
            End Try
        Next
    End Sub

    Public Function GetParent(Of T)(source As IParent) As T
        ' Only the immediate parent is checked. On a mismatch the result is the default of T, for
        ' example 0 for Integer.
        Return If(source?.Parent IsNot Nothing AndAlso TypeOf source.Parent Is T, CType(source.Parent, T), Nothing)
    End Function

    ''' <summary>
    ''' Recursive climb: if source's parent A is an IParent whose parent B is a T, B is returned.
    ''' The climb stops with Nothing at a parent that is neither T nor IParent.
    ''' </summary>
    Public Function FindParent(Of T)(source As IParent) As T
        If source?.Parent Is Nothing Then
            Return Nothing
        End If
        Dim sourceParent = source.Parent
        If TypeOf sourceParent Is T Then
            Return CType(sourceParent, T)
        ElseIf TypeOf sourceParent Is IParent Then
            Return FindParent(Of T)(DirectCast(sourceParent, IParent))
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Marker attribute; SetParentProperties passes it to the property filter as an attribute
    ''' filter.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Property Or AttributeTargets.Field)>
    Public Class NoParent
        Inherits Attribute
    End Class
End Module

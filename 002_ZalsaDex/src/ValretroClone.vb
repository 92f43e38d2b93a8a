' Deep copies object graphs through reflection. DeepClone is the entry point and picks a strategy
' by runtime type: it returns immutables as they are, copies simple lists, rebuilds object lists
' and dictionaries, delegates to a public Clone method when one exists, and otherwise creates an
' instance and copies each field through ValretroFieldClone and ValretroBackingClone, which
' recurse back into DeepClone. One reference-keyed map of source to clone is passed through the
' whole recursion, so shared and cyclic references keep their shape. Cloned children that
' implement IParent are pointed at their new owner, and caught exceptions break into the debugger
' only when IsValretroMasterUser is set.
Imports System.IO
Imports System.Reflection
Imports System.Windows.Media


Public Module ValretroClone
#Region "Reflection"

    ''' <summary>
    ''' Names of fields that DeepClone does not copy. For sources that are not IList, DeepClone
    ''' drops "_items", "items" and "_size" from this set, so only lists skip their backing storage
    ''' and rebuild their items through IList.Add instead.
    ''' </summary>
    Public Property CloneExcludedNamesFields As Object = {"_parent", "_Parent", "_ParentUnit", "itemTypeProperties", "onListChanged", "_PropertyCustomErrors", "_MeasurementsList", "_Validation", "_items", "items", "_size"}
    ''' <summary>
    ''' Attribute types handed to GetFilteredFields with the name list, so fields marked NoClone or
    ''' NonSerialized are kept out of the field copy.
    ''' </summary>
    Public Property CloneExcludedAttributeTypesFields As Object = {GetType(NoClone), GetType(NonSerializedAttribute)}


    ''' <summary>
    ''' Reads the target's current value first because some branches of ValretroBackingClone keep or
    ''' update it in place rather than replacing it. The value is then written back whatever the
    ''' branch did.
    ''' </summary>
    Public Sub ValretroFieldClone(Of T)(fieldInfo As FieldInfo, source As T, target As T, existingObjects As Dictionary(Of Object, Object))
        Dim targetValue = fieldInfo.GetValue(target)
        Dim sourceValue = fieldInfo.GetValue(source)
        ValretroBackingClone(sourceValue, targetValue, fieldInfo.FieldType, target, existingObjects, $"F: {fieldInfo.DeclaringType.Name}{vbTab}{source.GetType}.{fieldInfo.Name}")
        fieldInfo.SetValue(target, targetValue)
    End Sub

    ''' <summary>
    ''' Property counterpart of ValretroFieldClone; it needs a readable and writable property, since
    ''' it both gets and sets on the target.
    ''' </summary>
    Public Sub ValretroPropertyClone(Of T)(propertyInfo As PropertyInfo, source As T, target As T, existingObjects As Dictionary(Of Object, Object))
        Dim targetValue = propertyInfo.GetValue(target)
        Dim sourceValue = propertyInfo.GetValue(source)
        ValretroBackingClone(sourceValue, targetValue, propertyInfo.PropertyType, target, existingObjects, $"P: {propertyInfo.DeclaringType.Name}{vbTab}{source.GetType}.{propertyInfo.Name}")
        propertyInfo.SetValue(target, targetValue)
    End Sub

    ''' <summary>
    ''' targetValue is ByRef so each branch can replace the caller's value. Branches in order: null
    ''' clears it, value types and strings are copied, listed reference types are shared,
    ''' RelayCommand, UIEntry and CommonUnit keep whatever the target already holds, IEntry values
    ''' are updated in place, and everything else is deep cloned with the shared map.
    ''' </summary>
    Private Sub ValretroBackingClone(ByRef sourceValue As Object, ByRef targetValue As Object, valueType As Type, ByVal target As Object, existingObjects As Dictionary(Of Object, Object), Optional headerInfo As String = "")
        Try
            If sourceValue Is Nothing Then
                targetValue = Nothing
            ElseIf IsCopyType(valueType) Then
                targetValue = sourceValue
            ElseIf valueType.In(GetType(String), GetType(SolidColorBrush), GetType(Brush), GetType(Color), GetType(ClsUnit), GetType(FileInfo)) Then
                targetValue = sourceValue
            ElseIf valueType.In(GetType(RelayCommand), GetType(UIEntry), GetType(CommonUnit)) Then
                ' Do nothing
            ElseIf GetType(IEntry).IsAssignableFrom(valueType) Then
                ' An IEntry already present on the target is updated rather than replaced; if the
                ' target holds none, it stays Nothing.
                Dim tv As IEntry = targetValue
                Dim sv As IEntry = sourceValue
                If tv IsNot Nothing Then
                    targetValue.NativeValue = sourceValue.NativeValue
                    tv.Parameter = sv.Parameter
                    tv.Description = sv.Description
                End If
            Else
                targetValue = ValretroClone.DeepClone(sourceValue, existingObjects)
                If TypeOf targetValue Is IParent Then
                    ' A cloned child is reparented to the object that owns the field, overriding
                    ' the source parent that DeepClone copied.
                    CType(targetValue, IParent).Parent = target
                End If
            End If
        Catch ex As Exception
            ' On failure targetValue keeps its prior value, which the caller still writes back.
            If IsValretroMasterUser Then Stop
        End Try
    End Sub


#End Region

#Region "Clone Extension"

    ''' <summary>
    ''' Example: a field marked NonSerialized, checked against {NoClone, NonSerializedAttribute},
    ''' gives True. Inherit is True, so attributes declared on base members count too. A null or
    ''' empty type list, or a null member, gives False.
    ''' </summary>
    Public Function IsDefinedIn(memberInfo As MemberInfo, attributeTypes As IEnumerable(Of Type)) As Boolean
        If attributeTypes Is Nothing OrElse attributeTypes.Count = 0 Then
            Return False
        Else
            If memberInfo Is Nothing Then Return False
            Return attributeTypes?.Any(Function(x) memberInfo.IsDefined(x, True))
        End If
    End Function

    Public Function IsDefinedNotIn(memberInfo As MemberInfo, attributeTypes As IEnumerable(Of Type)) As Boolean
        Return Not IsDefinedIn(memberInfo, attributeTypes)
    End Function

    Public Function IsCopyType(ByVal type As Type) As Boolean
        Return type.IsPrimitive OrElse type.IsValueType OrElse type Is GetType(String)
    End Function

    Public Function IsCopyType(ByVal obj As Object) As Boolean
        ' Nothing counts as copyable, so null values pass through unchanged.
        If obj Is Nothing Then Return True
        Dim type As Type = obj.GetType
        Return IsCopyType(type)
    End Function

    Public Function IsNotCopyType(ByVal obj As Object) As Boolean
        Return (Not IsCopyType(obj))
    End Function

    ''' <summary>
    ''' Matches sources by reference, so equal but distinct objects keep their own clones.
    ''' </summary>
    Private Class ReferenceComparer
        Implements IEqualityComparer(Of Object)
        Public Overloads Function Equals(x As Object, y As Object) As Boolean Implements IEqualityComparer(Of Object).Equals
            Return x Is y
        End Function
        Public Overloads Function GetHashCode(obj As Object) As Integer Implements IEqualityComparer(Of Object).GetHashCode
            ' Uses the identity hash so overridden GetHashCode cannot merge distinct sources,
            ' which keeps hashing consistent with the Is test above.
            Return System.Runtime.CompilerServices.RuntimeHelpers.GetHashCode(obj)
        End Function
    End Class

    ''' <summary>
    ''' Performs a deep copy through reflection.
    ''' </summary>
    Public Function DeepClone(Of T)(Source As T, Optional existingObjects As Dictionary(Of Object, Object) = Nothing) As T
        Try
            If Source Is Nothing Then Return Nothing
            ' The map is created only on the outermost call and passed down every recursion, so
            ' each top-level clone has its own source-to-clone table.
            If existingObjects Is Nothing Then existingObjects = New Dictionary(Of Object, Object)(New ReferenceComparer)
            ' A source already being cloned returns its clone, so a child referring back to an
            ' ancestor gets the new ancestor and no infinite recursion occurs.
            If existingObjects.ContainsKey(Source) Then Return CType(existingObjects(Source), T)
            Dim sw As Stopwatch = Stopwatch.StartNew
            Dim sourceType = Source.GetType

            ' Counts how often each runtime type passes through DeepClone.
            If Not DataTypes2.ContainsKey(sourceType) Then DataTypes2.Add(sourceType, 0)
            DataTypes2(sourceType) += 1

            Dim result As T

            Try
                'Copy primitive types
                If IsCopyType(sourceType) Then
                    ' Primitives, strings and boxed structs are returned as the same instance.
                    Return Source 'skip Copy Types (immutable)
                ElseIf sourceType.In(GetType(SolidColorBrush), GetType(Brush), GetType(Color), GetType(ClsUnit), GetType(FileInfo)) Then
                    Return Source
                ElseIf sourceType.In(GetType(List(Of String)), GetType(List(Of Double)), GetType(List(Of Integer)), GetType(List(Of Single))) Then
                    ' Elements of these lists are values or strings, so a new list holding the
                    ' same elements is enough. These lists are not recorded in the map, so two
                    ' references to one such list produce two copies.
                    Dim newList = Activator.CreateInstance(Source.GetType())
                    newList.AddRange(Source)
                    Return newList
                ElseIf sourceType.In(GetType(List(Of Object))) Then
                    Dim newList = Activator.CreateInstance(Source.GetType())
                    ' Registered before the items are cloned, so an item pointing back at this
                    ' list resolves to the new list.
                    existingObjects(Source) = newList
                    For Each item In CType(Source, IEnumerable)
                        If item.GetType.IsValueType OrElse item.GetType.In(GetType(String)) Then
                            newList.Add(item)
                        Else
                            Dim clonedItem = DeepClone(item, existingObjects)
                            If TypeOf clonedItem Is IParent Then
                                CType(clonedItem, IParent).Parent = newList
                            End If
                            newList.Add(clonedItem)
                        End If
                    Next
                    Return newList
                ElseIf sourceType.IsArray Then
                    CloneMessageUpdate($"Old Clone Array: {sourceType}")
                    Return DeepCloneObject(Source)
                ElseIf TypeOf Source Is IDictionary Then
                    Dim comparerProperty = sourceType.GetProperty("Comparer")
                    If comparerProperty IsNot Nothing Then
                        ' Rebuilds the dictionary with the source's comparer, so a
                        ' case-insensitive key set stays case-insensitive; this assumes a
                        ' constructor taking the comparer.
                        result = Activator.CreateInstance(sourceType, New Object() {comparerProperty.GetValue(Source)})
                    Else
                        result = Activator.CreateInstance(sourceType)
                    End If
                    ' Registered before the entries are cloned, for the same cycle reason as
                    ' lists.
                    existingObjects(Source) = result

                    For Each item In CType(Source, IDictionary)
                        Dim clonedKey = DeepClone(item.key, existingObjects)
                        Dim clonedValue = DeepClone(item.value, existingObjects)
                        If TypeOf clonedKey Is IParent Then
                            CType(clonedKey, IParent).Parent = result
                        End If
                        If TypeOf clonedValue Is IParent Then
                            CType(clonedValue, IParent).Parent = result
                        End If
                        CType(result, IDictionary).Add(clonedKey, clonedValue)
                    Next
                    Return result
                End If
            Catch ex As Exception
                ' A failure above falls through to the generic path below with result still unset.
                If IsValretroMasterUser Then Stop
            End Try

            Try

                ' Any type with a public method named Clone is handed to it, and that method alone
                ' decides how deep the copy goes; its result is not recorded in the map.
                Dim customCLone = sourceType.GetMethod("Clone")
                If customCLone IsNot Nothing Then
                    CloneMessageUpdate($"Custom Clone: {Source.GetType}")
                    result = CObj(Source).Clone
                    Return result
                End If

                Try
                    ' Needs a parameterless constructor; without one the fallback DeepCloneObject
                    ' is used instead.
                    result = Activator.CreateInstance(Source.GetType())
                Catch ex As Exception
                    CloneMessageUpdate($"Activator Failed: {sourceType}")
                    If IsValretroMasterUser Then Stop
                    Return DeepCloneObject(Source)
                End Try
                ' Registered before the fields are copied, so field values that reach back to
                ' Source resolve to result.
                existingObjects(Source) = result


                If Source.GetType IsNot result.GetType Then Stop
                If IsValretroMasterUser Then
                    If GetType(IEntry).IsAssignableFrom(Source.GetType) Then
                        Stop
                    End If
                End If

                ' For example, a plain class with a field named _items has that field cloned,
                ' while a list type skips it and refills through Add below.
                Dim excludedNames As Object = If(TypeOf Source Is IList, CloneExcludedNamesFields, CType(CloneExcludedNamesFields, IEnumerable).Cast(Of String).Except({"_items", "items", "_size"}).ToArray())
                Dim fields = GetFilteredFields(Source, excludedNames, CloneExcludedAttributeTypesFields, Nothing, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance, False)
                For Each field In fields
                    Try
                        ValretroFieldClone(field, Source, result, existingObjects)
                    Catch ex As Exception
                        If IsValretroMasterUser Then Stop
                    End Try
                Next

                If TypeOf result Is IParent AndAlso TypeOf Source Is IParent Then
                    ' The clone starts with the original's parent; callers such as
                    ' ValretroBackingClone and the collection loops then reassign it to the new
                    ' owner.
                    CType(result, IParent).Parent = CType(Source, IParent).Parent
                End If


                If TypeOf Source Is IEnumerable Then
                    If TypeOf Source Is IList Then
                        ' Clears anything the constructor put in the list, so the result holds
                        ' exactly the cloned source items in order.
                        CType(result, IList).Clear()
                        For Each item In CType(Source, IList)
                            Try
                                Dim clonedItem = DeepClone(item, existingObjects)
                                If TypeOf clonedItem Is IParent Then
                                    CType(clonedItem, IParent).Parent = result
                                End If
                                CType(result, IList).Add(clonedItem)
                            Catch ex As Exception
                                If IsValretroMasterUser Then Stop
                            End Try
                        Next
                    ElseIf TypeOf Source Is IDictionary Then
                        ' Reached for dictionaries only when the dedicated dictionary branch above
                        ' threw, because its catch falls through to this generic path.
                        CType(result, IDictionary).Clear()
                        For Each item In CType(Source, IDictionary)
                            Try
                                Dim clonedKey = DeepClone(item.key, existingObjects)
                                Dim clonedValue = DeepClone(item.value, existingObjects)
                                If TypeOf clonedKey Is IParent Then
                                    CType(clonedKey, IParent).Parent = result
                                End If
                                If TypeOf clonedValue Is IParent Then
                                    CType(clonedValue, IParent).Parent = result
                                End If
                                CType(result, IDictionary).Add(clonedKey, clonedValue)
                            Catch ex As Exception
                                If IsValretroMasterUser Then Stop
                            End Try
                        Next
                    Else
                        ' Enumerables that are neither lists nor dictionaries get no item copy.
                        ' These locals only record the source's collection interfaces for
                        ' inspection at the break, and a failing cast lands in the catch below.
                        Dim sg = Source
                        Dim rg = result
                        Dim si = TypeOf Source Is IEnumerable
                        Dim siog = TypeOf Source Is IEnumerable(Of Object)
                        Dim sil = TypeOf Source Is IList
                        Dim silog = TypeOf Source Is IList(Of Object)
                        Dim sal = GetType(IList).IsAssignableFrom(Source.GetType)
                        Dim sc = TypeOf Source Is ICollection
                        Dim scou = TypeOf Source Is ICollection(Of Object)

                        Dim col = CType(Source, ICollection)
                        Dim rcol = CType(result, ICollection)

                        Dim ilc = CType(Source, IList)
                        Dim ilr = CType(result, IList)
                        If IsValretroMasterUser Then Stop
                    End If
                End If
            Catch ex As Exception
                If IsValretroMasterUser Then Debugger.Break()
            End Try

            ' Nothing is returned when the generic path failed before creating the instance.
            Return result

        Catch ex As Exception
            Debugger.Break()
            Return Nothing
        End Try
    End Function

#End Region

End Module

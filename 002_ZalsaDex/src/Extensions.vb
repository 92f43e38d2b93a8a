' Extension helpers for this program fall into several groups: copying objects, building and
' querying collections, tolerant numeric comparisons, text formatting, Eyeshot geometry and WPF
' visibility. Clone chooses a copy strategy for an object: the type's own public Clone method,
' ValretroClone.DeepClone, or a BinaryFormatter round trip in DeepCloneObject. UpdateFrom copies
' state member by member. It gets the members from GetFilteredProperties and GetFilteredFields and
' passes them through the Update overloads, which treat IEntry and IParent values specially. Both
' Clone and UpdateFrom save ValidationClass.DisableGlobalValidation, set it for the duration of
' the copy and then put back the saved value, so validation elsewhere is switched off while they
' run. Module-level state includes DataTypes2, which counts the types that reach the fallback
' deep-copy path, and CloneMessage, a list of distinct messages.
Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Text.RegularExpressions
Imports System.Windows
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry

''' <summary>
''' Every public member here is either a standalone helper or an extension callable as instance
''' syntax on the first parameter's type; the module also holds shared mutable state (DataTypes2,
''' CloneMessage, indent, ColumnDivider) that lives for the whole process.
''' </summary>
Public Module Extensions

    ''' <summary>
    ''' Marker attribute for properties and fields; UpdateFrom passes it as an excluded attribute
    ''' type, so members carrying it are left untouched when one object's state is copied onto
    ''' another.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Property Or AttributeTargets.Field)>
    Public Class NoClone
        Inherits System.Attribute
    End Class

    Public T1Total As Double = 0.00
    Public T2Total As Double = 0.00
    Public TCount As Double = 0.00
    ''' <summary>
    ''' Accumulates distinct messages; it is only appended to, so it grows for the life of the
    ''' process unless cleared elsewhere.
    ''' </summary>
    Public CloneMessage As New List(Of String)
    ''' <summary>
    ''' Adds msg only if an equal string is not already present, so repeated reports of the same
    ''' problem appear once.
    ''' </summary>
    Public Sub CloneMessageUpdate(ByVal msg As String)
        If CloneMessage.Contains(msg) Then Exit Sub
        CloneMessage.Add(msg)
    End Sub
    ''' <summary>
    ''' Keyed by runtime type; each value counts how many times Clone fell through to the deep-copy
    ''' path for that type, which shows which types lack their own Clone method.
    ''' </summary>
    Public DataTypes2 As New Dictionary(Of Type, Integer)
    ''' <summary>
    ''' Generic copy entry point. Nothing returns Nothing straight away. Otherwise the global
    ''' validation switch is turned off for the copy and restored in Finally, even if a copy
    ''' strategy throws.
    ''' </summary>
    <Extension()>
    Public Function Clone(Of T)(originalObject As T) As T
        If originalObject Is Nothing Then Return Nothing
        ' The previous value is kept rather than simply reset to False afterwards, so nested calls
        ' (Clone inside UpdateFrom, or Clone calling Clone) restore whatever their caller had.
        Dim DisabelGlobalValidationSaved = ValidationClass.DisableGlobalValidation

        ValidationClass.DisableGlobalValidation = True
        Dim result As T
        Try

        Dim ObjType As Type = originalObject.GetType()
        ' GetMethod without flags finds only a public method with that exact name on the runtime
        ' type; this module's extension Clone is not a member of the type and is not found here.
        Dim cloneMthd = ObjType.GetMethod("Clone")
        ' When the type supplies Clone, the late-bound call uses it, so the copy's depth and
        ' semantics are whatever that method implements.
        If Not cloneMthd Is Nothing Then
            result = originalObject.Clone
        Else
            ' Types without their own Clone are counted before copying so DataTypes2 records every
            ' fallback use, whichever engine performs it.
            If Not DataTypes2.ContainsKey(ObjType) Then
                DataTypes2.Add(ObjType, 0)
            End If
            DataTypes2(ObjType) += 1

            ' Flags.ValretroClone selects the copy engine; the BinaryFormatter path needs every
            ' reachable object to be serializable and yields Nothing on failure, which then
            ' becomes the default of T.
            If Flags.ValretroClone Then
                result = ValretroClone.DeepClone(originalObject, Nothing)
            Else
                result = DeepCloneObject(originalObject)
            End If

        End If

        Finally
            ' Runs on both success and exception, so the global validation switch can never be
            ' left disabled by a failed copy.
            ValidationClass.DisableGlobalValidation = DisabelGlobalValidationSaved
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Nesting depth for DeepCloneObjectLogging; each recursion adds 2 before descending and
    ''' subtracts 2 after returning.
    ''' </summary>
    Private indent As Object = 0
    ''' <summary>
    ''' Deep copy through a BinaryFormatter round trip, so every object reachable from
    ''' originalObject must be serializable. Returns Nothing for Nothing, a non-serializable
    ''' top-level type or any other failure, such as a non-serializable member deeper in the graph.
    ''' </summary>
    <Extension()>
    Public Function DeepCloneObject(ByVal originalObject As Object) As Object
        Try
            If originalObject Is Nothing Then
                If Valretro_ApplicationInfo.IsValretroMasterUser Then
                    Debugger.Break()
                End If
                Return Nothing
            End If

            ' Checked before serializing so a non-serializable top-level type is reported by name
            ' in the log instead of surfacing only as a formatter exception.
            If Not originalObject.GetType().IsSerializable Then
                If Valretro_ApplicationInfo.ShowValretroMasterUser Then
                    ValretroBox.Show($"Error in clone, object is not serializable: {originalObject.GetType()}", "", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
                    Debugger.Break()
                End If
                ValretroLog.ValretroLogAppend($"Error in clone, object is not serializable: {originalObject.GetType()}", False)
                Return Nothing
            End If
            Dim result As Object
            ' Serialize writes the whole object graph into memory; the stream position must go
            ' back to 0 before Deserialize, or the reader would start at the end and find no data.
            Using stream As New MemoryStream()
                Dim formatter As New BinaryFormatter()
                formatter.Serialize(stream, originalObject)
                stream.Position = 0
                result = formatter.Deserialize(stream)
            End Using
            ' Whatever Parent the round trip produced is overwritten with the original's Parent,
            ' so the copy hangs from the same owner as the source rather than from any serialized
            ' copy of it.
            If TypeOf (result) Is IParent _
            AndAlso TypeOf (originalObject) Is IParent Then
                CType(result, IParent).Parent = CType(originalObject, IParent).Parent
            End If

            Return result
        Catch ex As Exception
            ' Detailed member-by-member diagnosis runs only when the master-user display flag is
            ' set, because it re-serializes each field individually.
            If Valretro_ApplicationInfo.ShowValretroMasterUser Then
                DeepCloneObjectLogging(True, originalObject)
            End If
            ' No copy could be made, so Nothing is returned, as for a non-serializable top-level
            ' type.
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Diagnoses why serialization failed by trying each serializable, non-NonSerialized field of
    ''' originalObject on its own. On the first field that throws it recurses into that field's
    ''' value and then stops. This drills down toward the innermost member that cannot be
    ''' round-tripped. Every exception inside is swallowed, so the routine never disturbs its
    ''' caller.
    ''' </summary>
    Public Sub DeepCloneObjectLogging(DetailedLogging As Boolean, ByVal originalObject As Object)
        Try

            If DetailedLogging = False Then
                Exit Sub
            End If
            Dim Sw As Stopwatch = Stopwatch.StartNew()

            Dim type = originalObject.GetType()
            ' GetAllFields walks the base-type chain, so private fields declared on ancestors are
            ' inspected as well as those on the runtime type.
            Dim fields As List(Of FieldInfo) = GetAllFields(type, BindingFlags.DeclaredOnly Or BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance)

            Dim fieldCount As Integer = 0
            For Each field In fields
                fieldCount += 1

                ' Fields whose declared type is not serializable, or that are marked
                ' NonSerialized, are skipped because the formatter would not try to write them as
                ' part of the parent either.
                If field.FieldType.IsSerializable AndAlso
                   Not field.IsNotSerialized Then
                    Dim fieldValue = field.GetValue(originalObject)
                    If fieldValue IsNot Nothing Then
                        Using stream As New MemoryStream()
                            Try

                                Dim formatter As New BinaryFormatter()
                                Sw.Restart()
                                formatter.Serialize(stream, fieldValue)

                                Dim T1 = Sw.ElapsedMilliseconds()
                                stream.Position = 0
                                Sw.Restart()
                                Dim result = formatter.Deserialize(stream)

                                Dim T2 = Sw.ElapsedMilliseconds()

                            Catch ex As Exception
                                ' Depth rises only around the recursive call, so after it returns
                                ' the level is back where it was.
                                indent += 2
                                DeepCloneObjectLogging(DetailedLogging, fieldValue)
                                indent -= 2
                                ' Exit Sub stops the scan at the first failing field; later fields
                                ' and the collection check below are not examined once a culprit
                                ' has been followed.
                                Exit Sub
                            End Try
                        End Using
                    End If
                End If
            Next
            ' For a non-empty collection the first element is examined as a representative of the
            ' items, using late-bound indexing at 0.
            If TypeOf originalObject Is IEnumerable AndAlso Enumerable.Any(originalObject) Then
                Dim NameObject As Object = originalObject(0)
                indent += 2
                DeepCloneObjectLogging(DetailedLogging, NameObject)
                indent -= 2
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Default reflection scope for the helpers below: instance members of any visibility,
    ''' restricted to those declared on the type being queried rather than inherited ones.
    ''' </summary>
    Private Const BindingFlagsBase As BindingFlags = BindingFlags.DeclaredOnly Or BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic

    ''' <summary>
    ''' Collects fields from the type and then each base type in turn, up to Object. DeclaredOnly
    ''' makes each level contribute only its own fields. A name already taken by a more derived
    ''' level is skipped, so for duplicate names the most derived field wins.
    ''' </summary>
    <Extension()>
    Public Function GetAllFields(ByVal type As Type, Optional ByVal bindingFlags As BindingFlags = BindingFlagsBase) As List(Of FieldInfo)
        Dim FieldList As New List(Of FieldInfo)
        Do While Not type Is Nothing
            Dim fields = type.GetFields(bindingFlags)
            ' The predicate re-reads FieldList's names on each test, so fields added from lower
            ' levels hide same-named fields further up the hierarchy.
            Dim Fields2 As IEnumerable(Of FieldInfo) = fields.Where(Function(x) NotIn(x.Name, FieldList.Select(Function(y) y.Name)))
            FieldList.AddRange(Fields2)
            type = type.BaseType
        Loop
        Return FieldList
    End Function
    ''' <summary>
    ''' Same walk as GetAllFields but for properties; the most derived property is kept when several
    ''' levels declare the same name.
    ''' </summary>
    <Extension()>
    Public Function GetAllProperties(ByVal type As Type, Optional ByVal bindingFlags As BindingFlags = BindingFlagsBase) As List(Of PropertyInfo)
        Dim PropertyList As New List(Of PropertyInfo)
        Do While Not type Is Nothing
            Dim properties = type.GetProperties(bindingFlags)
            Dim properties2 As IEnumerable(Of PropertyInfo) = properties.Where(Function(x) NotIn(x.Name, PropertyList.Select(Function(y) y.Name)))
            PropertyList.AddRange(properties2)
            type = type.BaseType
        Loop
        Return PropertyList
    End Function

    ''' <summary>
    ''' Returns readable properties of obj's runtime type after three exclusions: exact property
    ''' name, exact property type (subtypes are not matched) and attribute test through
    ''' ValretroClone.IsDefinedNotIn. Unlike GetFilteredFields, this reads only what GetProperties
    ''' returns for the runtime type. With the default DeclaredOnly flag, properties inherited from
    ''' base types are not included. Nothing yields an empty sequence.
    ''' </summary>
    <Extension()>
    Public Function GetFilteredProperties(ByVal obj As Object,
                                          Optional ByVal excludeNames As IEnumerable(Of String) = Nothing,
                                          Optional ByVal excludeAttributeTypes As IEnumerable(Of Type) = Nothing,
                                          Optional ByVal excludeTypes As IEnumerable(Of Type) = Nothing,
                                          Optional ByVal bindingFlags As BindingFlags = BindingFlagsBase,
                                          Optional RWOnly As Boolean = True) As IEnumerable(Of PropertyInfo)

        If obj Is Nothing Then
            Return Enumerable.Empty(Of PropertyInfo)
        End If

        ' Nothing arguments become empty sets, so callers may omit any filter and every lookup is
        ' a hash test.
        Dim excludeNamesSet = If(excludeNames IsNot Nothing, New HashSet(Of String)(excludeNames), New HashSet(Of String)())
        Dim excludeAttributeTypesSet = If(excludeAttributeTypes IsNot Nothing, New HashSet(Of Type)(excludeAttributeTypes), New HashSet(Of Type)())
        Dim excludeTypesSet = If(excludeTypes IsNot Nothing, New HashSet(Of Type)(excludeTypes), New HashSet(Of Type)())

        ' The result is a lazy query; it is evaluated each time the caller enumerates it, against
        ' the type's property list.
        Dim result As IEnumerable(Of PropertyInfo) = obj.GetType().GetProperties(bindingFlags) _
        .Where(Function(prop) prop.CanRead _
                               AndAlso Not excludeNamesSet.Contains(prop.Name) _
                               AndAlso Not excludeTypesSet.Contains(prop.PropertyType) _
                               AndAlso ValretroClone.IsDefinedNotIn(prop, excludeAttributeTypesSet))
        ' RWOnly, the default, also requires a setter, since Update writes each property back with
        ' SetValue.
        If RWOnly Then
            Return result.Where(Function(prop) prop.CanWrite AndAlso prop.CanRead)
        Else
            Return result
        End If

    End Function

    ''' <summary>
    ''' Field counterpart of GetFilteredProperties, but it draws on GetAllFields, so private fields
    ''' declared on base classes are included. It applies the same name, exact-type and attribute
    ''' exclusions, and Nothing yields an empty sequence.
    ''' </summary>
    <Extension()>
    Public Function GetFilteredFields(ByVal obj As Object,
                    Optional ByVal excludeNames As IEnumerable(Of String) = Nothing,
                    Optional ByVal excludeAttributeTypes As IEnumerable(Of Type) = Nothing,
                    Optional ByVal excludeTypes As IEnumerable(Of Type) = Nothing,
                    Optional ByVal bindingFlags As BindingFlags = BindingFlagsBase,
                    Optional RWOnly As Boolean = True) As IEnumerable(Of FieldInfo)
        If obj Is Nothing Then
            Return Enumerable.Empty(Of FieldInfo)
        End If

        Dim excludeNamesSet = If(excludeNames IsNot Nothing, New HashSet(Of String)(excludeNames), New HashSet(Of String)())
        Dim excludeAttributeTypesSet = If(excludeAttributeTypes IsNot Nothing, New HashSet(Of Type)(excludeAttributeTypes), New HashSet(Of Type)())
        Dim excludeTypesSet = If(excludeTypes IsNot Nothing, New HashSet(Of Type)(excludeTypes), New HashSet(Of Type)())

        ' Names are compared case-sensitively, so excluding "_parent" does not exclude "_Parent";
        ' UpdateFrom lists both spellings for that reason.
        Dim result As IEnumerable(Of FieldInfo) = obj.GetType().GetAllFields(bindingFlags).Where(
            Function(field) Not excludeNamesSet.Contains(field.Name) _
                             AndAlso Not excludeTypesSet.Contains(field.FieldType) _
                             AndAlso ValretroClone.IsDefinedNotIn(field, excludeAttributeTypesSet)
            )

        ' With RWOnly, ReadOnly (init-only) fields are dropped so that later writes target only
        ' assignable fields.
        If RWOnly Then
            Return result.Where(Function(field) Not field.IsInitOnly)
        Else
            Return result
        End If
    End Function


    ''' <summary>
    ''' Applies the single-property Update to each property in turn, copying from source to
    ''' destination in enumeration order.
    ''' </summary>
    <Extension()>
    Public Sub Update(Of T)(ByVal filteredProperties As IEnumerable(Of PropertyInfo), ByVal source As T, ByVal destination As T)
        filteredProperties.ForEach(Sub(prop) Update(prop, source, destination))
    End Sub

    ''' <summary>
    ''' Applies the single-field Update to each field in turn, copying from source to destination in
    ''' enumeration order.
    ''' </summary>
    <Extension()>
    Public Sub Update(Of T)(ByVal filteredFields As IEnumerable(Of FieldInfo), ByVal source As T, ByVal destination As T)
        filteredFields.ForEach(Sub([field]) Update([field], source, destination))
    End Sub

    ''' <summary>
    ''' Copies one property from source to destination. Values that are IEntry are copied by value
    ''' into the destination's existing entry, and IParent values are moved and re-parented. All
    ''' other values are assigned with SetValue inside a Try, and a failed assignment breaks into
    ''' the debugger instead of propagating.
    ''' </summary>
    <Extension()>
    Public Sub Update(Of T)(ByVal propInfo As PropertyInfo, source As T, destination As T)
        ' Properties whose declared type's short name is "UIButton" are never copied, whatever
        ' namespace that type lives in.
        If [In](propInfo.PropertyType.Name, {"UIButton"}) Then
            Exit Sub
        End If
        Dim sourceValue = propInfo.GetValue(source)
        ' For entries only NativeValue is transferred (late-bound), so the destination keeps its
        ' own entry object and whatever else it holds, such as header text.
        If TypeOf sourceValue Is IEntry Then
            Dim destinationValue = propInfo.GetValue(destination)
            destinationValue.NativeValue = sourceValue.NativeValue
        ElseIf TypeOf sourceValue Is IParent Then
            ' The destination now references the very same instance as source, and the next line
            ' makes that shared instance point its Parent at destination.
            propInfo.SetValue(destination, sourceValue)
            CType(sourceValue, IParent).Parent = destination
        Else
            Try
                propInfo.SetValue(destination, sourceValue)
            Catch ex As Exception
                Debugger.Break()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Field counterpart of the property Update with the same UIButton skip and IEntry/IParent
    ''' handling; here a failed SetValue is not caught and propagates to the caller.
    ''' </summary>
    <Extension()>
    Public Sub Update(Of T)(ByVal fieldInfo As FieldInfo, ByVal source As T, ByVal destination As T)
        If [In](fieldInfo.FieldType.Name, {"UIButton"}) Then
            Exit Sub
        End If
        Dim sourceValue = fieldInfo.GetValue(source)
        If TypeOf sourceValue Is IEntry Then
            Dim destinationValue = fieldInfo.GetValue(destination)
            destinationValue.NativeValue = sourceValue.NativeValue
        ElseIf TypeOf sourceValue Is IParent Then
            fieldInfo.SetValue(destination, sourceValue)
            CType(sourceValue, IParent).Parent = destination
        Else
            ' Plain fields, value types included, are assigned directly; reference-type values end
            ' up shared between source and destination.
            fieldInfo.SetValue(destination, sourceValue)
        End If
    End Sub

    ''' <summary>
    ''' Copies source's state onto target in place: first readable and writable properties, then
    ''' writable fields, leaving out parent links, indexers and NoClone members. Both validation
    ''' switches are disabled during the copy and restored afterwards. Any exception is logged and
    ''' ends the copy part-way, with some members already updated.
    ''' </summary>
    <Extension()>
    Public Sub UpdateFrom(Of T)(target As T, source As T, Optional updateParent As Boolean = True)
        ' Two separate validation switches are saved and cleared so setters fired by the copy do
        ' not validate half-updated objects.
        Dim ValidationEntryPreviousSaved = Validation.ValidationGlobal
        Validation.ValidationGlobal = False
        Dim DisabelGlobalValidationSaved = ValidationClass.DisableGlobalValidation
        ValidationClass.DisableGlobalValidation = True

        Try
            ' Parent links are excluded so that the loop does not redirect target to source's
            ' owner; "Item" and the explicit IList.Item are excluded because indexers cannot be
            ' read without an index argument.
            Dim ReferenceOnlyfieldNames As String() = New String() {"_parent", "_Parent", "parent", "Parent", "Item", "System.Collections.IList.Item"}
            Dim excludedAttributeTypes As Type() = New Type() {GetType(NoClone)}

            ' Properties are written before fields, so where a property and its backing field are
            ' both copied, the field value written afterward is what remains.
            Dim properties As IEnumerable(Of PropertyInfo) = source.GetFilteredProperties(ReferenceOnlyfieldNames, excludedAttributeTypes)
            properties.Update(source, target)

            ' Get the filtered fields
            Dim fields As IEnumerable(Of FieldInfo) = source.GetFilteredFields(ReferenceOnlyfieldNames, excludedAttributeTypes)
            ' Update the target object with the filtered fields from source
            fields.Update(source, target)

            ' With updateParent, target is attached to source's parent as a last step; the cast of
            ' source assumes source shares target's type, as T implies.
            If updateParent Then
                If TypeOf target Is IParent Then
                    Dim TargetParent = CType(target, IParent)
                    Dim SourceParent = CType(source, IParent)
                    TargetParent.Parent = SourceParent.Parent
                End If
            End If

        Catch ex As Exception
            ValretroLog.ValretroLogAppend("Error in Update Object from 2nd Object")
        End Try

        ' Restored after the Try/Catch so the saved switches come back even when the copy failed
        ' and was logged.
        ValidationClass.DisableGlobalValidation = DisabelGlobalValidationSaved
        Validation.ValidationGlobal = ValidationEntryPreviousSaved
        ' DisableValidation is carried over last, after the global switches are back, so target
        ' ends with source's per-object setting.
        If TypeOf target Is IValidation Then CType(target, IValidation).DisableValidation = CType(source, IValidation).DisableValidation
    End Sub
    ''' <summary>
    ''' Builds a new dictionary with the same keys, each value passed through Clone, and any IParent
    ''' copy re-parented to parent. This makes the copied children belong to the new owner rather
    ''' than the original's owner. A Nothing source returns Nothing.
    ''' </summary>
    <Extension()>
    Public Function CloneDictionaryWithParent(Of T As Class)(source As Dictionary(Of String, T), parent As Object) As Dictionary(Of String, T)
        If source Is Nothing Then Return Nothing

        Dim clonedDictionary As New Dictionary(Of String, T)(source.Count)
        For Each kvp As KeyValuePair(Of String, T) In source
            ' Clone may return Nothing for values it cannot copy; such keys are still added,
            ' mapping to Nothing.
            Dim NewT = Clone(kvp.Value)
            If TypeOf NewT Is IParent Then CType(NewT, IParent).Parent = parent
            clonedDictionary(kvp.Key) = NewT
        Next

        Return clonedDictionary
    End Function


    ''' <summary>
    ''' Reads a property even if it is indexed, by supplying the default value of each index
    ''' parameter; for an Item(Integer) indexer this reads element 0.
    ''' </summary>
    <Extension()>
    Public Function GetValuePro(propInfo As PropertyInfo, source As Object) As Object
        Dim parameters As ParameterInfo() = propInfo.GetIndexParameters()
        ' HasItems is False for an empty parameter array, which marks an ordinary non-indexed
        ' property.
        If HasItems(parameters) Then
            ' Default parameters
            Dim defaultParams = GetDefaultParameterValues(parameters)

            Return propInfo.GetValue(source, defaultParams)
        Else
            ' Property without indexing
            Return propInfo.GetValue(source)
        End If
    End Function

    ''' <summary>
    ''' Default arguments for a property's indexer; a non-indexed property gives an empty array.
    ''' </summary>
    <Extension()>
    Public Function GetDefaultParameterValues(prop As PropertyInfo) As Object()
        Dim parameters As ParameterInfo() = prop.GetIndexParameters()
        Return GetDefaultParameterValues(parameters)
    End Function

    ''' <summary>
    ''' One argument per parameter, in order: zero-like values for value types and Nothing for
    ''' reference types, as GetDefault produces.
    ''' </summary>
    <Extension()>
    Public Function GetDefaultParameterValues(props As ParameterInfo()) As Object()
        Return props.Select(Function(p) GetDefault(p.ParameterType)).ToArray()
    End Function

    ''' <summary>
    ''' Activator on a value type builds its zero value (0, False, default struct); reference types
    ''' get Nothing.
    ''' </summary>
    <Extension()>
    Private Function GetDefault(type As Type) As Object
        Return If(type.IsValueType, Activator.CreateInstance(type), Nothing)
    End Function

    ''' <summary>
    ''' Boxes each element into a List(Of Object); a Nothing input gives Nothing through ?., and a
    ''' failure shows the error and returns an empty list.
    ''' </summary>
    <Extension()>
    Function ToListOfObject(Of T)(originalObject As IEnumerable(Of T)) As List(Of Object)
        Try
            Return originalObject?.Cast(Of Object).ToList()
        Catch ex As Exception
            WPFError.ShowMessage(ex)
            Return New List(Of Object)
        End Try
    End Function

    ''' <summary>
    ''' Lowercases each string with the current culture; a Nothing list returns Nothing, and a
    ''' Nothing element throws and produces an empty list after the error is shown.
    ''' </summary>
    <Extension()>
    Function ToListOfStringLower(originalString As List(Of String)) As List(Of String)
        Try
            Return originalString?.Select(Function(s) s.ToLower()).ToList()
        Catch ex As Exception
            WPFError.ShowMessage(ex)
            Return New List(Of String)
        End Try
    End Function

    ''' <summary>
    ''' Each item is converted with VB Val, which reads the leading numeric part, so "12abc" gives
    ''' 12 and non-numeric text gives 0 rather than failing.
    ''' </summary>
    <Extension()>
    Public Function ToListOfDouble(Of T)(originalObject As List(Of T)) As List(Of Double)
        Try
            Return originalObject.Select(Function(item) Val(item)).ToList
        Catch ex As Exception
            WPFError.ShowMessage(ex)
            Return New List(Of Double)
        End Try
    End Function
    <Extension()>
    Public Function ToListOfDouble(Of T)(originalObject As IEnumerable(Of T)) As List(Of Double)
        Try
            Return originalObject.Select(Function(item) Val(item)).ToList
        Catch ex As Exception
            WPFError.ShowMessage(ex)
            Return New List(Of Double)
        End Try
    End Function

    ''' <summary>
    ''' Each item's text must parse as a whole Integer; one unparsable item, for example "x" in
    ''' {"1","x"}, discards the whole result and returns an empty list after the error is shown.
    ''' </summary>
    <Extension()>
    Public Function ToListOfInteger(Of T)(originalObject As List(Of T)) As List(Of Integer)
        Try
            Return originalObject.Select(Function(item) Integer.Parse(item.ToString())).ToList
        Catch ex As Exception
            WPFError.ShowMessage(ex)
            Return New List(Of Integer)
        End Try
    End Function
    <Extension()>
    Public Function ToListOfInteger(Of T)(originalObject As IEnumerable(Of T)) As List(Of Integer)
        Try
            Return originalObject.Select(Function(item) Integer.Parse(item.ToString())).ToList
        Catch ex As Exception
            WPFError.ShowMessage(ex)
            Return New List(Of Integer)
        End Try
    End Function

    ''' <summary>
    ''' Nothing elements stay as Nothing entries instead of throwing, because of ?. on ToString.
    ''' </summary>
    <Extension()>
    Public Function ToListOfString(Of T)(originalObject As IEnumerable(Of T)) As List(Of String)
        Try
            Return originalObject.Select(Function(item) item?.ToString()).ToList
        Catch ex As Exception
            WPFError.ShowMessage(ex)
            Return New List(Of String)
        End Try
    End Function

    ''' <summary>
    ''' Keeps the last N elements in order; Math.Max stops a negative skip when N exceeds Count, so
    ''' 5 items with N=2 skip 3, while N=9 returns all 5.
    ''' </summary>
    <Extension()>
    Public Function TakeLast(Of T)(source As List(Of T), N As Integer) As List(Of T)
        Return source.Skip(Math.Max(0, source.Count - N)).ToList()
    End Function

    ''' <summary>
    ''' Concatenates the given collections in argument order into one new list, skipping any that
    ''' are Nothing; zero arguments give an empty result.
    ''' </summary>
    Public Function Combine(Of T)(ParamArray collections As IEnumerable(Of T)()) As IEnumerable(Of T)
        Dim listOfStrings As New List(Of T)

        ' Add each collection to the list.
        For Each collection In collections
            If collection IsNot Nothing Then
                listOfStrings.AddRange(collection)
            End If
        Next

        ' Cast the list back to IEnumerable(Of T)
        Dim result As IEnumerable(Of T) = CType(CType(listOfStrings, Object), IEnumerable(Of T))

        Return result
    End Function

    ''' <summary>
    ''' Replaces Nothing with an empty sequence so callers can enumerate without a null check.
    ''' </summary>
    <Extension()>
    Public Function OrEmpty(Of T)(Source As IEnumerable(Of T)) As IEnumerable(Of T)
        Return If(Source, Enumerable.Empty(Of T))
    End Function

    ''' <summary>
    ''' Appends a dash string of length Number, converted to T. If Number is 0 or less, the length
    ''' becomes the longest ToString among the existing members. Prepend(Number) keeps Max from
    ''' failing on an empty list: {"ab","abcd"} with 0 gives max(0,2,4)=4.
    ''' </summary>
    <Extension()>
    Public Sub AddDashes(Of T)(ByRef source As List(Of T), Optional Number As Integer = 0)
        If Number <= 0 Then Number = source.Select(Function(Member) Member.ToString.Length).Prepend(Number).Max

        ' Convert.ChangeType turns the string from Html.Dashes into T, so T must be a type that
        ' can be converted from String.
        Dim Dash As T = Convert.ChangeType(Html.Dashes(Number), GetType(T))
        source.Add(Dash)
    End Sub

    ''' <summary>
    ''' For each item, reads the named member case-insensitively. It tries a property first and then
    ''' a method with no parameters. The result is one value per item, in order. Lookups use the
    ''' static type T, not each item's runtime type. A name that matches neither throws
    ''' ArgumentException, but only when there is at least one item.
    ''' </summary>
    <Extension()>
    Public Function PropertyList(Of T)(collection As IEnumerable(Of T), memberName As String) As List(Of Object)
        Dim propertyValues As New List(Of Object)
        Dim itemType As Type = GetType(T)

        For Each item In collection
            Dim prop = itemType.GetProperty(memberName, BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
            If prop IsNot Nothing Then
                propertyValues.Add(prop.GetValue(item))
                Continue For
            End If

            Dim method = itemType.GetMethod(memberName, BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
            If method IsNot Nothing AndAlso method.GetParameters().Length = 0 Then
                propertyValues.Add(method.Invoke(item, Nothing))
                Continue For
            End If

            ' Reached only when neither a property nor a parameterless method matched; a method
            ' with parameters also ends here.
            Throw New ArgumentException($"Member '{memberName}' not found or is not a property/parameterless method on type '{itemType.Name}'")
        Next

        Return propertyValues
    End Function

    ''' <summary>
    ''' Projects each element with selector into a new list.
    ''' </summary>
    <Extension()>
    Public Function GetList(Of T, TProperty)(collection As IEnumerable(Of T), selector As Func(Of T, TProperty)) As List(Of TProperty)
        Return collection.Select(selector).ToList()
    End Function

    ''' <summary>
    ''' Returns the first element, or when there is none a fresh instance of the element type whose
    ''' Parent is set late-bound to source. The element type must therefore have a public
    ''' parameterless constructor and a Parent member.
    ''' </summary>
    <Extension()>
    Function Props(Of T)(source As IEnumerable(Of T)) As T
        If HasItems(source) Then
            Return source.First
        Else
            ' AsQueryable().ElementType gives the element type T even for an empty collection,
            ' which has no item to inspect.
            Dim Property1 = Activator.CreateInstance(source.AsQueryable().ElementType)
            Property1.Parent = source
            Return Property1
        End If
    End Function

    ''' <summary>
    ''' Sorts by X, then Y, then Z, and materializes the result, so later changes to the input do
    ''' not affect it.
    ''' </summary>
    <Extension()>
    Public Function Ascending(Points As IEnumerable(Of Point3D)) As IEnumerable(Of Point3D)
        Return Points.OrderBy(Function(Pt) Pt.X).ThenBy(Function(Pt) Pt.Y).ThenBy(Function(Pt) Pt.Z).ToList
    End Function

    ''' <summary>
    ''' Rebuilds a dictionary from key/value pairs; duplicate keys throw ArgumentException.
    ''' </summary>
    <Extension()>
    Public Function ToDictionary(Of TKey, TValue)(source As IEnumerable(Of KeyValuePair(Of TKey, TValue))) As Dictionary(Of TKey, TValue)
        Return source.ToDictionary(Function(pair) pair.Key, Function(pair) pair.Value)
    End Function

    ''' <summary>
    ''' Returns the list value nearest SearchValue by absolute difference; on a tie the earlier
    ''' value wins because IndexOf finds the first minimum. {1,4,9} with 5 gives differences
    ''' {4,1,4}, index 1, result 4. An empty list throws from Min.
    ''' </summary>
    <Extension()>
    Function FindClosest(List As List(Of Double), SearchValue As Double) As Double
        Dim DifferenceList As New List(Of Double)
        For ListIndex = 0 To List.Count - 1
            DifferenceList.Add(Math.Abs(List.Item(ListIndex) - SearchValue))
        Next
        Return List(DifferenceList.IndexOf(DifferenceList.Min))
    End Function

    ''' <summary>
    ''' Sorts and returns the result of Clone instead of List itself, using List_Sort_Ascending;
    ''' compare Ascending below, which sorts the list it is given.
    ''' </summary>
    <Extension()>
    Function SortAscending(List As List(Of String)) As List(Of String)
        Dim _List = Clone(List)
        ValretroFunctions.List_Sort_Ascending(_List)
        Return _List
    End Function
    <Extension()>
    Function SortAscending(List As List(Of Double)) As List(Of Double)
        Dim _List = Clone(List)
        ValretroFunctions.List_Sort_Ascending(_List)
        Return _List
    End Function

    ''' <summary>
    ''' Sorts the passed list in place by ordinal (case-sensitive, culture-free) comparison and
    ''' returns the same instance, so "B" comes before "a".
    ''' </summary>
    <Extension()>
    Public Function Ascending(List As List(Of String)) As List(Of String)
        List.Sort(Function(x, y) String.Compare(x, y, StringComparison.Ordinal))
        Return List
    End Function


    ''' <summary>
    ''' Centroid of the points as the mean of each coordinate; an empty list divides 0 by 0 and
    ''' gives NaN in every coordinate.
    ''' </summary>
    Public Function Average(ListPoints As List(Of Point3D)) As Point3D
        Dim SumX As Double = 0
        Dim SumY As Double = 0
        Dim SumZ As Double = 0
        For Each Pts In ListPoints
            SumX += Pts.X
            SumY += Pts.Y
            SumZ += Pts.Z
        Next
        Return New Point3D(SumX / ListPoints.Count, SumY / ListPoints.Count, SumZ / ListPoints.Count)
    End Function
    ''' <summary>
    ''' Smallest Value among the units; an empty sequence throws from Enumerable.Min.
    ''' </summary>
    <Extension()>
    Function Min(commonUnits As IEnumerable(Of CommonUnit)) As Double
        Return commonUnits.Select(Function(unit) unit.Value).Min
    End Function

    Function Min(ParamArray values As Double()) As Double
        Return values.Min
    End Function

    ''' <summary>
    ''' Units whose Value is zero within the IsNotZero tolerance are ignored; if every unit is zero,
    ''' nothing remains and Min throws.
    ''' </summary>
    <Extension()>
    Function MinIgnoringZeros(commonUnits As IEnumerable(Of CommonUnit)) As Double
        Dim filteredUnits = commonUnits.Where(Function(unit) unit.Value.IsNotZero).ToList
        Return filteredUnits.Select(Function(unit) unit.Value).Min
    End Function

    ''' <summary>
    ''' Evenly spaced values that include both ends: with start 0, end 10 and n 5, the step is
    ''' 10/4=2.5, giving 0, 2.5, 5, 7.5, 10. n must be at least 2 so that n-1 is a valid divisor.
    ''' </summary>
    <Extension()>
    Function CreateListOfDoubles(startValue As Double, endValue As Double, n As Integer) As List(Of Double)
        ' Check if the number of items is valid
        If n < 2 Then
            Throw New ArgumentException("The number of items must be at least 2.")
        End If

        ' Create a new list to hold the doubles
        Dim listOfDoubles As New List(Of Double)

        ' Calculate the difference between each double
        Dim difference As Double = (endValue - startValue) / (n - 1)

        ' Add the doubles to the list
        For i As Integer = 0 To n - 1
            listOfDoubles.Add(startValue + i * difference)
        Next

        ' Return the list of doubles
        Return listOfDoubles
    End Function

    ''' <summary>
    ''' Applies String.Replace to each element of the result of Clone, not to value itself; a
    ''' Nothing element throws.
    ''' </summary>
    <Extension()>
    Public Function ReplaceString(value As List(Of String), OldString As String, NewString As String) As List(Of String)
        Dim list = Clone(value)
        For Count = 0 To list.Count - 1
            list(Count) = list(Count).Replace(OldString, NewString)
        Next
        Return list
    End Function

    ''' <summary>
    ''' Folds a set of result texts into one verdict. The check ignores case, FAIL outranks PASS and
    ''' Nothing items are ignored. For example, {"Pass","fail"} gives FAIL, while {"x",Nothing}
    ''' gives NEUTRAL.
    ''' </summary>
    <Extension()>
    Public Function ToResult(value As IEnumerable(Of Object)) As String
        Dim ResultList As List(Of String) = value.Select(Function(Item) If(Item Is Nothing, Nothing, Item.ToString.ToLower)).ToList
        If ResultList.Contains("FAIL".ToLower) Then Return "FAIL"
        If ResultList.Contains("PASS".ToLower) Then Return "PASS"
        Return "NEUTRAL"
    End Function
    ''' <summary>
    ''' A sequence fails if any ratio exceeds 1; a ratio of exactly 1 passes, and an empty sequence
    ''' throws from Max.
    ''' </summary>
    <Extension()>
    Public Function ToResult(UnityRatios As IEnumerable(Of Double)) As String
        Dim list = UnityRatios.Select(Function(Item) Item).ToList
        If list.Max > 1 Then Return "FAIL"
        Return "PASS"
    End Function
    ''' <summary>
    ''' Strictly greater than 1 fails, so 1.0 passes and 1.0001 fails.
    ''' </summary>
    <Extension()>
    Public Function ToResult(UnityRatio As Double) As String
        If UnityRatio > 1 Then Return "FAIL"
        Return "PASS"
    End Function
    <Extension()>
    Public Function ToOutputResult(Output As ClsOutput_Collection) As OutputResult
        Return New OutputResult(Output, "NEUTRAL")
    End Function
    ''' <summary>
    ''' Matches only the exact upper-case text "FAIL"; "fail" or Nothing are not failures.
    ''' </summary>
    <Extension()>
    Public Function IsFail(result As String) As Boolean
        Return [In](result, {"FAIL"})
    End Function
    ''' <summary>
    ''' Anything other than exact "FAIL" counts as a pass, including Nothing, "NEUTRAL" and
    ''' "WARNING".
    ''' </summary>
    <Extension()>
    Public Function IsPass(result As String) As Boolean
        Return NotIn(result, {"FAIL"})
    End Function
#Region "String"
    ''' <summary>
    ''' Wraps non-blank text in square brackets; blank text gives an empty string instead of "[]".
    ''' </summary>
    <Extension()>
    Public Function Brackets(value As String) As String
        Return If(ValretroFunctions.IsBlank(value), "", $"[{value}]")
    End Function
    ''' <summary>
    ''' Blank text yields just the prefix; otherwise the prefix is placed directly before value with
    ''' no separator.
    ''' </summary>
    <Extension()>
    Public Function Prefix(value As String, Pre As String) As String
        Return If(ValretroFunctions.IsBlank(value), $"{Pre}", $"{Pre}{value}")
    End Function
    <Extension()>
    Public Function ToString_IsHot(value As Boolean) As String
        Return If(value, "(Hot)", "(Cold)")
    End Function
    ''' <summary>
    ''' Adds a trailing colon only to text with visible characters; Nothing or whitespace gives an
    ''' empty string.
    ''' </summary>
    <Extension()>
    Public Function ColonBack(value As String) As String
        Return If(String.IsNullOrWhiteSpace(value), "", value + ":")
    End Function
    <Extension()>
    Public Function ColonFront(value As String) As String
        Return If(String.IsNullOrWhiteSpace(value), "", ": " + value)
    End Function

    ''' <summary>
    ''' Concatenates AppendString onto each element with late-bound +, returning a new list; the
    ''' elements must support + with a String.
    ''' </summary>
    <Extension()>
    Public Function Append(listString As List(Of Object), AppendString As String) As List(Of Object)
        Dim newList As New List(Of Object)
        For Each obj In listString
            newList.Add(obj + AppendString)
        Next obj
        Return newList
    End Function
    ''' <summary>
    ''' Removes reference keywords wherever they appear and then trims. "Fig 3" becomes "3", and
    ''' "Table 2" becomes "2".
    ''' </summary>
    <Extension()>
    Public Function StripPrefix(value As String) As String
        If value Is Nothing Then Return value
        ' Longer keywords go first ("Figure" before "Fig", "Table" before "Tab"); in the other
        ' order "Figure 1" would leave "ure 1".
        value = value.Replace("Figure", "")
        value = value.Replace("Fig", "")
        value = value.Replace("Table", "")
        value = value.Replace("Tab", "")
        value = value.Replace("Tbl", "")
        value = value.Replace("Eqn", "")
        value = value.Replace("Equation", "")
        value = value.Replace("Ref", "")
        value = value.Replace("Para", "")
        value = value.Replace("Sec", "")
        Return Trim(value)
    End Function
    <Extension()>
    Public Function ExpandRefs(value As String) As String
        Return ValretroFunctions.ExpandReferences(value)
    End Function

    <Extension()>
    Public Function ToDouble(str As String) As Double
        Return Double.Parse(str)
    End Function


    ''' <summary>
    ''' Counts maximal runs of non-whitespace characters, so "a  b c" gives 3 however much spacing
    ''' separates the words.
    ''' </summary>
    <Extension()>
    Public Function CountWords(value As String) As Integer
        If value Is Nothing Then Return 0
        Dim wordCount As Integer = Regex.Matches(value, "\S+").Count
        Return wordCount
    End Function

    ''' <summary>
    ''' Returns the largest word count among the strings, not their total; an empty or Nothing list
    ''' gives 0.
    ''' </summary>
    <Extension()>
    Public Function CountWords(StringList As List(Of String)) As Integer
        If HasNoItems(StringList) Then Return 0
        Dim WordCount = StringList.Max(Function(x) CountWords(x))
        Return WordCount
    End Function


    ''' <summary>
    ''' Removes only the sub/sup tag markers and keeps their contents, so
    ''' "x&lt;sup&gt;2&lt;/sup&gt;" becomes "x2"; Nothing yields an empty string.
    ''' </summary>
    <Extension()>
    Public Function RemoveSubscriptsSuperscripts(OriginalString As String) As String
        Return If(OriginalString?.Replace("<sub>", "").Replace("</sub>", "").Replace("<sup>", "").Replace("</sup>", ""), "").TrimEnd
    End Function
    ''' <summary>
    ''' Unlike RemoveSubscriptsSuperscripts, this deletes tagged spans with their contents and then
    ''' all whitespace. "f&lt;sub&gt;c&lt;/sub&gt; max" becomes "fmax". Nothing text throws from
    ''' Regex.Replace.
    ''' </summary>
    <Extension()>
    Public Function IOFormat(text As String) As String
        ' The lazy .*? stops at the nearest closing tag, so two separate subscripts do not swallow
        ' the text between them.
        Dim pattern As String = "<sub>.*?</sub>|<sup>.*?</sup>"
        Dim removedSubSup As String = Regex.Replace(text, pattern, String.Empty)
        Dim removedSpaces As String = Regex.Replace(removedSubSup, "\s", String.Empty)
        removedSpaces = removedSpaces.Trim()

        Return removedSpaces
    End Function
    ''' <summary>
    ''' Writes Power's default ToString text as a superscript on the string; SquareRoot below uses
    ''' exponent "0.5" rather than a radical sign.
    ''' </summary>
    <Extension()>
    Public Function ToPower(OriginalString As String, Power As Double) As String
        Return Html.Superscript(OriginalString, Power.ToString)
    End Function
    <Extension()>
    Public Function Squared(OriginalString As String) As String
        Return Html.Superscript(OriginalString, "2")
    End Function
    <Extension()>
    Public Function Cubed(OriginalString As String) As String
        Return Html.Superscript(OriginalString, "3")
    End Function
    <Extension()>
    Public Function SquareRoot(OriginalString As String) As String
        Return Html.Superscript(OriginalString, "0.5")
    End Function
    ''' <summary>
    ''' Builds an equation reference by putting Ref.Eqn before the given text and passing the result
    ''' through Html.Subscript.
    ''' </summary>
    <Extension()>
    Public Function Equation(Eqn As String) As String
        Return Html.Subscript($"{Ref.Eqn}{Eqn}")
    End Function
#End Region
#Region "BOOLEAN"
    ''' <summary>
    ''' True for NaN and for positive or negative infinity.
    ''' </summary>
    <Extension()>
    Public Function IsNotFinite(value As Double) As Boolean
        Return Double.IsNaN(value) OrElse Double.IsInfinity(value)
    End Function
    <Extension()>
    Public Function IsFinite(value As Double) As Boolean
        Return Not value.IsNotFinite
    End Function
    ''' <summary>
    ''' True only when every cell of the matrix is a finite number.
    ''' </summary>
    <Extension()>
    Public Function AllFinite(matrix As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix) As Boolean
        Return Not matrix.AnyNotFinite
    End Function
    ''' <summary>
    ''' Scans row by row and stops at the first NaN or infinite cell.
    ''' </summary>
    <Extension()>
    Public Function AnyNotFinite(matrix As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix) As Boolean
        For i = 0 To matrix.RowCount - 1
            For j = 0 To matrix.ColumnCount - 1
                If matrix(i, j).IsNotFinite Then Return True
            Next
        Next
        Return False
    End Function
    ''' <summary>
    ''' Single-precision check: True when the value is neither NaN nor infinite.
    ''' </summary>
    <Extension()>
    Public Function HasValue(value As Single) As Boolean
        Return Not Single.IsNaN(value) AndAlso Not Single.IsInfinity(value)
    End Function
    ''' <summary>
    ''' Behaves exactly like IsZero; any treatment of NaN or infinity comes from
    ''' ValretroFunctions.IsMatch.
    ''' </summary>
    <Extension()>
    Public Function IsZeroOrInvalid(value As Double, Optional Tolerance As Double = 0.0001) As Boolean
        Return ValretroFunctions.IsMatch(value, 0, Tolerance)
    End Function

    ''' <summary>
    ''' Zero test with an absolute tolerance of 0.0001 by default; CommonUnit's overload below
    ''' defaults to 0.01 instead.
    ''' </summary>
    <Extension()>
    Public Function IsZero(value As Double, Optional Tolerance As Double = 0.0001) As Boolean
        Return ValretroFunctions.IsMatch(value, 0, Tolerance)
    End Function
    <Extension()>
    Public Function IsZero(value As Integer) As Boolean
        Return value = 0
    End Function

    ''' <summary>
    ''' Compares the unit's Value with 0 through IsEqual using tolerance 0.01.
    ''' </summary>
    <Extension()>
    Public Function IsZero(value As CommonUnit, Optional Tolerance As Double = 0.01) As Boolean
        Return IsEqual(value.Value, 0, Tolerance)
    End Function

    ''' <summary>
    ''' Uses the default 0.0001 tolerance of IsZero(Double); there is no way to pass another
    ''' tolerance here.
    ''' </summary>
    <Extension()>
    Public Function IsNotZero(value As Double) As Boolean
        Return Not (IsZero(value))
    End Function

    <Extension()>
    Public Function IsNotZero(value As Integer) As Boolean
        Return Not (IsZero(value))
    End Function

    ''' <summary>
    ''' Tolerance comparison with a default of 0.01.
    ''' </summary>
    <Extension()>
    Public Function IsEqual(value As Double, compareValue As Double, Optional Tolerance As Double = 0.01) As Boolean
        Return ValretroFunctions.IsMatch(value, compareValue, Tolerance)
    End Function
    ''' <summary>
    ''' Values within tolerance count as equal. So with the default 0.01, 1.005 is treated as ≤ 1.
    ''' The non-short-circuit Or evaluates both sides.
    ''' </summary>
    <Extension()>
    Public Function IsLessThanOrEqual(value As Double, compareValue As Double, Optional Tolerance As Double = 0.01) As Boolean
        Return ValretroFunctions.IsMatch(value, compareValue, Tolerance) Or value < compareValue

    End Function
    <Extension()>
    Public Function IsGreaterThanOrEqual(value As Double, compareValue As Double, Optional Tolerance As Double = 0.01) As Boolean
        Return ValretroFunctions.IsMatch(value, compareValue, Tolerance) Or value > compareValue

    End Function

    ''' <summary>
    ''' Tolerance test through IsNotMatch, using 0.01 by default.
    ''' </summary>
    <Extension()>
    Public Function IsNotEqual(value As Double, compareValue As Double, Optional Tolerance As Double = 0.01) As Boolean
        Return ValretroFunctions.IsNotMatch(value, compareValue, Tolerance)
    End Function

    ''' <summary>
    ''' Comparison trims both sides and ignores case. A Nothing value gives False, while a Nothing
    ''' compareValue throws.
    ''' </summary>
    <Extension()>
    Public Function IsEqual(value As String, compareValue As String) As Boolean
        Return value IsNot Nothing AndAlso value.Trim.ToLower = compareValue.Trim.ToLower
    End Function
    ''' <summary>
    ''' A Nothing value returns False here too, so for Nothing both IsEqual and IsNotEqual are
    ''' False.
    ''' </summary>
    <Extension()>
    Public Function IsNotEqual(value As String, compareValue As String) As Boolean
        Return value IsNot Nothing AndAlso value.Trim.ToLower <> compareValue.Trim.ToLower
    End Function

    ''' <summary>
    ''' Compares component by component, each within the default 0.01 double tolerance; a Nothing
    ''' value gives False.
    ''' </summary>
    <Extension()>
    Public Function IsEqual(value As Vector3D, compareValue As Vector3D) As Boolean
        Return value IsNot Nothing _
        AndAlso IsEqual(value.X, compareValue.X) _
        AndAlso IsEqual(value.Y, compareValue.Y) _
        AndAlso IsEqual(value.Z, compareValue.Z)
    End Function
    <Extension()>
    Public Function IsEqual(value As Point3D, compareValue As Point3D) As Boolean
        Return value IsNot Nothing _
        AndAlso IsEqual(value.X, compareValue.X) _
        AndAlso IsEqual(value.Y, compareValue.Y) _
        AndAlso IsEqual(value.Z, compareValue.Z)
    End Function
    ''' <summary>
    ''' Entries without a header on either side are treated as equal without further checks;
    ''' otherwise header and description must both match by the trimmed, case-insensitive string
    ''' rule.
    ''' </summary>
    <Extension()>
    Public Function IsEqual(value As IEntry, compareValue As IEntry) As Boolean
        If value.Header Is Nothing OrElse compareValue.Header Is Nothing Then Return True
        Return IsEqual(value.Header, compareValue.Header) AndAlso IsEqual(value.Description, compareValue.Description)

    End Function


    ''' <summary>
    ''' Lower clamp that also maps NaN and negative infinity to minValue; positive infinity passes
    ''' through unchanged.
    ''' </summary>
    <Extension()>
    Public Function AtLeast(Value As Double, minValue As Double) As Double
        If Double.IsNaN(Value) OrElse Double.IsNegativeInfinity(Value) OrElse Value < minValue Then
            Return minValue
        Else
            Return Value
        End If
    End Function


    ''' <summary>
    ''' Upper clamp that maps NaN and positive infinity to maxValue; negative infinity passes
    ''' through unchanged.
    ''' </summary>
    <Extension()>
    Public Function AtMost(Value As Double, maxValue As Double) As Double
        If Double.IsNaN(Value) OrElse Double.IsPositiveInfinity(Value) OrElse Value > maxValue Then
            Return maxValue
        Else
            Return Value
        End If
    End Function


    ''' <summary>
    ''' Substitutes newValue when Value matches matchValue within 1e-7, a near-exact test meant for
    ''' sentinel values such as 0.
    ''' </summary>
    <Extension()>
    Public Function ReplaceIf(Value As Double, matchValue As Double, newValue As Double) As Double
        If ValretroFunctions.IsMatch(Value, matchValue, 0.0000001) Then
            Return newValue
        Else
            Return Value
        End If
    End Function

    ''' <summary>
    ''' Integer clamp: values below minValue come back as minValue.
    ''' </summary>
    <Extension()>
    Public Function AtLeast(Value As Integer, minValue As Integer) As Integer
        If Value < minValue Then
            Return minValue
        Else
            Return Value
        End If
    End Function

    <Extension()>
    Public Function AtMost(Value As Integer, maxValue As Integer) As Integer
        If Value > maxValue Then
            Return maxValue
        Else
            Return Value
        End If
    End Function


    <Extension()>
    Public Function ReplaceIf(Value As Integer, matchValue As Integer, newValue As Integer) As Integer
        If Value = matchValue Then
            Return newValue
        Else
            Return Value
        End If
    End Function

    ''' <summary>
    ''' Empty or Nothing input returns defaultValue instead of letting Max throw.
    ''' </summary>
    <Extension()>
    Public Function MaxOrDefault(source As IEnumerable(Of Double), Optional defaultValue As Double = 0) As Double
        If HasNoItems(source) Then Return defaultValue
        Return source.Max()
    End Function

    <Extension()>
    Public Function MaxOrDefault(source As IEnumerable(Of Integer), Optional defaultValue As Integer = 0) As Integer
        If HasNoItems(source) Then Return defaultValue
        Return source.Max()
    End Function

    ''' <summary>
    ''' A missing selector also returns the default; DefaultIfEmpty guards the projected sequence as
    ''' well.
    ''' </summary>
    <Extension()>
    Public Function MaxOrDefault(Of TSource)(source As IEnumerable(Of TSource), selector As Func(Of TSource, Double), Optional defaultValue As Double = 0) As Double
        If HasNoItems(source) OrElse selector Is Nothing Then Return defaultValue
        Return source.Select(selector).DefaultIfEmpty(defaultValue).Max()
    End Function

    <Extension()>
    Public Function MaxOrDefault(Of TSource)(source As IEnumerable(Of TSource), selector As Func(Of TSource, Integer), Optional defaultValue As Integer = 0) As Integer
        If HasNoItems(source) OrElse selector Is Nothing Then Return defaultValue
        Return source.Select(selector).DefaultIfEmpty(defaultValue).Max()
    End Function

    ''' <summary>
    ''' Maximum with a floor. {-3,-1} with the default floor 0 gives Max -1, then AtLeast 0 gives 0;
    ''' an empty input gives the floor.
    ''' </summary>
    <Extension()>
    Public Function MaxAtLeast(source As IEnumerable(Of Double), Optional minValue As Double = 0) As Double
        Return source.MaxOrDefault(minValue).AtLeast(minValue)
    End Function

    <Extension()>
    Public Function MaxAtLeast(source As IEnumerable(Of Integer), Optional minValue As Integer = 0) As Integer
        Return source.MaxOrDefault(minValue).AtLeast(minValue)
    End Function

    <Extension()>
    Public Function MaxAtLeast(Of TSource)(source As IEnumerable(Of TSource), selector As Func(Of TSource, Double), Optional minValue As Double = 0) As Double
        Return source.MaxOrDefault(selector, minValue).AtLeast(minValue)
    End Function

    <Extension()>
    Public Function MaxAtLeast(Of TSource)(source As IEnumerable(Of TSource), selector As Func(Of TSource, Integer), Optional minValue As Integer = 0) As Integer
        Return source.MaxOrDefault(selector, minValue).AtLeast(minValue)
    End Function
    ''' <summary>
    ''' Empty or Nothing input returns defaultValue instead of letting Min throw.
    ''' </summary>
    <Extension()>
    Public Function MinOrDefault(source As IEnumerable(Of Double), Optional defaultValue As Double = 0) As Double
        If HasNoItems(source) Then Return defaultValue
        Return source.Min()
    End Function

    <Extension()>
    Public Function MinOrDefault(source As IEnumerable(Of Integer), Optional defaultValue As Integer = 0) As Integer
        If HasNoItems(source) Then Return defaultValue
        Return source.Min()
    End Function

    <Extension()>
    Public Function MinOrDefault(Of TSource)(source As IEnumerable(Of TSource), selector As Func(Of TSource, Double), Optional defaultValue As Double = 0) As Double
        If HasNoItems(source) OrElse selector Is Nothing Then Return defaultValue
        Return source.Select(selector).DefaultIfEmpty(defaultValue).Min()
    End Function

    <Extension()>
    Public Function MinOrDefault(Of TSource)(source As IEnumerable(Of TSource), selector As Func(Of TSource, Integer), Optional defaultValue As Integer = 0) As Integer
        If HasNoItems(source) OrElse selector Is Nothing Then Return defaultValue
        Return source.Select(selector).DefaultIfEmpty(defaultValue).Min()
    End Function

    ''' <summary>
    ''' Minimum with a ceiling. With the default maxValue of 0, any positive minimum comes back as
    ''' 0: {2,5} gives 2 and then AtMost 0 gives 0.
    ''' </summary>
    <Extension()>
    Public Function MinAtMost(source As IEnumerable(Of Double), Optional maxValue As Double = 0) As Double
        Return source.MinOrDefault(maxValue).AtMost(maxValue)
    End Function

    <Extension()>
    Public Function MinAtMost(source As IEnumerable(Of Integer), Optional maxValue As Integer = 0) As Integer
        Return source.MinOrDefault(maxValue).AtMost(maxValue)
    End Function

    <Extension()>
    Public Function MinAtMost(Of TSource)(source As IEnumerable(Of TSource), selector As Func(Of TSource, Double), Optional maxValue As Double = 0) As Double
        Return source.MinOrDefault(selector, maxValue).AtMost(maxValue)
    End Function

    <Extension()>
    Public Function MinAtMost(Of TSource)(source As IEnumerable(Of TSource), selector As Func(Of TSource, Integer), Optional maxValue As Integer = 0) As Integer
        Return source.MinOrDefault(selector, maxValue).AtMost(maxValue)
    End Function

#End Region
#Region "String Conversion to Output and String with Unit"
    ''' <summary>
    ''' These formatters each pick a fixed PublicUnits unit object, which sets the unit and number
    ''' of decimals, and pass it the value with the same True/False flags.
    ''' </summary>
    <Extension()>
    Public Function ToString_Len(value As Double) As String
        Return PublicUnits.Unit.Length.In_mm.SendStrToForm(value, True, False)
    End Function
    <Extension()>
    Public Function ToString_LenBig(value As Double) As String
        Return PublicUnits.Unit.Length.Ft_m_3places.SendStrToForm(value, True, False)
    End Function
    <Extension()>
    Public Function ToString_None0(value As Double) As String
        Return PublicUnits.Unit.None.Places0.SendStrToForm(value, True, False)
    End Function
    <Extension()>
    Public Function ToString_None1(value As Double) As String
        Return PublicUnits.Unit.None.Places1.SendStrToForm(value, True, False)
    End Function

    <Extension()>
    Public Function ToString_None2(value As Double) As String
        Return PublicUnits.Unit.None.Places2.SendStrToForm(value, True, False)
    End Function
    <Extension()>
    Public Function ToString_None3(value As Double) As String
        Return PublicUnits.Unit.None.Places3.SendStrToForm(value, True, False)
    End Function

    <Extension()>
    Public Function ToString_None4(value As Double) As String
        Return PublicUnits.Unit.None.Places4.SendStrToForm(value, True, False)
    End Function
    <Extension()>
    Public Function ToString_None5(value As Double) As String
        Return PublicUnits.Unit.None.Places5.SendStrToForm(value, True, False)
    End Function


    <Extension()>
    Public Function ToString_Force(value As Double) As String
        Return PublicUnits.Unit.Force.Lb_N.SendStrToForm(value, True, False)
    End Function

    <Extension()>
    Public Function ToString_ForceBig(value As Double) As String
        Return PublicUnits.Unit.Force.Kip_KN.SendStrToForm(value, True, False)
    End Function


    <Extension()>
    Public Function ToString_Stress(value As Double) As String
        Return PublicUnits.Unit.Stress.Psi_KPa.SendStrToForm(value, True, False)
    End Function

    <Extension()>
    Public Function ToString_StressBig(value As Double) As String
        Return PublicUnits.Unit.Stress.Ksi_Mpa.Places2.SendStrToForm(value, True, False)
    End Function

    <Extension()>
    Public Function ToString_Temperature(value As Double) As String
        Return PublicUnits.Unit.Temperature.SendStrToForm(value, True, False)
    End Function
    ''' <summary>
    ''' Prefixes the plus-minus sign and forces two decimals, so 1.5 becomes "±1.50".
    ''' </summary>
    <Extension()>
    Public Function PlusOrMinus(value As Double) As String
        Return $"{ChrW(177)}{value:0.00}"
    End Function
    ''' <summary>
    ''' Plain angle conversion: Math.PI radians gives 180.
    ''' </summary>
    <Extension()>
    Public Function ToDegrees(radians As Double) As Double
        Return radians * (180 / Math.PI)
    End Function
    <Extension()>
    Public Function ToRadians(degrees As Double) As Double
        Return degrees * (Math.PI / 180)
    End Function

#End Region


    ''' <summary>
    ''' Relative change as a percentage of oldValue, ignoring direction. Old 4 and new 5 give
    ''' |1.25−1|×100 = 25. A decrease from 4 to 3 also gives 25. When both values are zero under
    ''' IsZero's 0.0001 tolerance the result is 0. A zero old value with a nonzero new value gives a
    ''' flat 100.
    ''' </summary>
    <Extension()>
    Public Function PercentDifference(oldValue As Double, newValue As Double) As Double

        If oldValue.IsZero AndAlso newValue.IsZero Then Return 0
        If oldValue.IsNotZero Then
            Return Math.Abs((newValue / oldValue) - 1) * 100
        Else
            Return 100
        End If
    End Function
    <Extension()>
    Public Function Abs(Value As Double) As Double
        Return Math.Abs(Value)
    End Function

    ''' <summary>
    ''' Zero counts as positive and yields 1, so multiplying by the factor never zeroes a value.
    ''' </summary>
    <Extension()>
    Public Function SignFactor(value As Double) As Double
        If value < 0 Then
            Return -1
        End If
        Return 1
    End Function
    ''' <summary>
    ''' Enumerates the whole sequence to count it; an empty sequence counts as even.
    ''' </summary>
    <Extension()>
    Public Function IsEven(Of T)(source As IEnumerable(Of T)) As Boolean
        Return source.Count() Mod 2 = 0
    End Function
    <Extension()>
    Public Function IsEven(value As Integer) As Boolean
        Return (value Mod 2) = 0
    End Function

    ''' <summary>
    ''' Membership test that is False when either the value or the collection is Nothing, using the
    ''' collection's own Contains and default equality.
    ''' </summary>
    <Extension()>
    Public Function [In](Of T)(value As T, collectionValues As IEnumerable(Of T)) As Boolean
        Return (collectionValues IsNot Nothing AndAlso value IsNot Nothing AndAlso collectionValues.Contains(value))
    End Function

    ''' <summary>
    ''' Exact negation of In: a Nothing value or Nothing collection counts as not in.
    ''' </summary>
    <Extension()>
    Public Function NotIn(Of T)(value As T, collectionValues As IEnumerable(Of T)) As Boolean
        Return Not (collectionValues IsNot Nothing AndAlso value IsNot Nothing AndAlso collectionValues.Contains(value))
    End Function


    <Extension()>
    Public Function IsFalse(value As Boolean) As Boolean
        Return Not value
    End Function

    ''' <summary>
    ''' ParamArray form, so callers can write value.In(a, b, c); it delegates to the sequence
    ''' overload.
    ''' </summary>
    <Extension()>
    Public Function [In](Of T)(value As T, ParamArray collectionValues As T()) As Boolean
        Return [In](value, DirectCast(collectionValues, IEnumerable(Of T)))
    End Function

    <Extension()>
    Public Function NotIn(Of T)(value As T, ParamArray collectionValues As T()) As Boolean
        Return NotIn(value, DirectCast(collectionValues, IEnumerable(Of T)))
    End Function

    ''' <summary>
    ''' Nothing and empty sequences both count as having no items.
    ''' </summary>
    <Extension()>
    Public Function HasItems(Of T)(data As IEnumerable(Of T)) As Boolean
        Return data IsNot Nothing AndAlso data.Any
    End Function
    <Extension()>
    Public Function HasNoItems(Of T)(data As IEnumerable(Of T)) As Boolean
        Return Not data.HasItems
    End Function
    ''' <summary>
    ''' True when there are at least minCount items. Collections that report Count answer without
    ''' enumerating. For other sequences it enumerates only until minCount is reached, so long or
    ''' lazy sequences are not fully walked.
    ''' </summary>
    <Extension()>
    Public Function HasItems(Of T)(data As IEnumerable(Of T), minCount As Integer) As Boolean
        If data Is Nothing Then Return False

        ' Generic ICollection is tried first, then the non-generic one, so arrays and lists both
        ' take the fast path.
        Dim collection As ICollection(Of T) = TryCast(data, ICollection(Of T))
        If collection IsNot Nothing Then Return collection.Count >= minCount

        Dim nonGenericCollection As ICollection = TryCast(data, ICollection)
        If nonGenericCollection IsNot Nothing Then Return nonGenericCollection.Count >= minCount

        ' Lazy sequences are counted one item at a time and the count stops as soon as it reaches
        ' minCount.
        Dim count As Integer = 0
        For Each item In data
            count += 1
            If count >= minCount Then Return True
        Next

        Return False
    End Function

    ''' <summary>
    ''' True when any value is zero or negative, not only exactly zero; Nothing gives False.
    ''' </summary>
    <Extension()>
    Public Function HasAZero(data As IEnumerable(Of Double)) As Boolean
        Return data IsNot Nothing AndAlso data.Any(Function(x) x <= 0)
    End Function


    ''' <summary>
    ''' Substring test that ignores case by upper-casing both strings.
    ''' </summary>
    <Extension()>
    Public Function ContainsAny(source As String, compare As String) As Boolean
        Return source.ToUpper.Contains(compare.ToUpper)
    End Function

    <Extension()>
    Public Function ContainsAny(source As String, containStrings As IEnumerable(Of String)) As Boolean
        Return containStrings.Any(Function(containString) source.ToUpper.Contains(containString.ToUpper))
    End Function
    <Extension()>
    Public Function NotContainsAny(source As String, compare As String) As Boolean
        Return Not source.ToUpper.Contains(compare.ToUpper)
    End Function

    <Extension()>
    Public Function EqualAny(source As String, compare As String) As Boolean
        Return source.ToUpper = compare.ToUpper
    End Function

    ''' <summary>
    ''' True when any list entry equals value ignoring case (lower-cased); Nothing value or list
    ''' gives False.
    ''' </summary>
    <Extension()>
    Public Function InAny(value As String, collectionValues As IEnumerable(Of String)) As Boolean
        If collectionValues Is Nothing OrElse value Is Nothing Then Return False
        Return collectionValues.Any(Function(listValue) listValue.ToLower = value.ToLower)
    End Function

    <Extension()>
    Public Function InAny(value As String, ParamArray collectionValues As String()) As Boolean
        Return value.InAny(DirectCast(collectionValues, IEnumerable(Of String)))
    End Function

    ''' <summary>
    ''' Generic type tests: True when obj is an instance of any listed type, subclasses included;
    ''' Nothing matches none.
    ''' </summary>
    <Extension()>
    Public Function IsType(Of T1)(obj As Object) As Boolean
        Return TypeOf obj Is T1
    End Function

    <Extension()>
    Public Function IsType(Of T1, T2)(obj As Object) As Boolean
        Return TypeOf obj Is T1 OrElse TypeOf obj Is T2
    End Function

    <Extension()>
    Public Function IsType(Of T1, T2, T3)(obj As Object) As Boolean
        Return TypeOf obj Is T1 OrElse TypeOf obj Is T2 OrElse TypeOf obj Is T3
    End Function

    <Extension()>
    Public Function IsType(Of T1, T2, T3, T4)(obj As Object) As Boolean
        Return TypeOf obj Is T1 OrElse TypeOf obj Is T2 OrElse TypeOf obj Is T3 OrElse TypeOf obj Is T4
    End Function

    ''' <summary>
    ''' Runtime-type version of IsType; Nothing obj gives False for every type.
    ''' </summary>
    <Extension()>
    Public Function IsOfType(obj As Object, ParamArray types As Type()) As Boolean
        For Each [type] As Type In types
            If [type].IsInstanceOfType(obj) Then
                Return True
            End If
        Next
        Return False
    End Function


#Region "Finding LINQ Items"
    ''' <summary>
    ''' First element that is not Nothing; an array of all Nothing yields the default of T.
    ''' </summary>
    <Extension()>
    Public Function FirstValid(Of T)(values As T()) As T
        Return values.FirstOrDefault(Function(v) v IsNot Nothing)
    End Function
    ''' <summary>
    ''' Unlike the built-in FirstOrDefault, the fallback value is chosen by the caller; it is
    ''' returned when no element matches.
    ''' </summary>
    <Extension()>
    Public Function FirstOrDefault(Of TSource)(source As IEnumerable(Of TSource), predicate As Func(Of TSource, Boolean), defaultValue As TSource) As TSource
        Return source.Where(predicate).DefaultIfEmpty(defaultValue).First()
    End Function
    <Extension()>
    Public Function LastOrDefault(Of TSource)(source As IEnumerable(Of TSource), predicate As Func(Of TSource, Boolean), defaultValue As TSource) As TSource
        Return source.Where(predicate).DefaultIfEmpty(defaultValue).Last()
    End Function
    ''' <summary>
    ''' ByRef: when value is not in valueList, the caller's variable itself is replaced by
    ''' overrideValue, or if that is Nothing by the list's first item. A Nothing list leaves value
    ''' unchanged.
    ''' </summary>
    <Extension()>
    Public Function MustBeIn(Of TSource)(ByRef value As TSource, valueList As IEnumerable(Of TSource), Optional overrideValue As TSource = Nothing) As TSource
        If valueList IsNot Nothing AndAlso value.NotIn(valueList) Then
            ' The If operator with two arguments falls back only when overrideValue is Nothing, so
            ' a value-type default such as 0 cannot trigger the fallback.
            value = If(overrideValue, valueList.FirstOrDefault)
        End If
        Return value
    End Function
    ''' <summary>
    ''' Item before the given position. For {a,b,c}, index 2 gives b, while index 0, a negative
    ''' index or an index past the end gives Nothing.
    ''' </summary>
    <Extension()>
    Public Function Previous(Of TSource)(source As IEnumerable(Of TSource), index As Integer) As TSource
        If source.Count <= index OrElse index <= 0 Then
            Return Nothing
        Else
            Return source.ToList(index:=index - 1)
        End If
    End Function
    <Extension()>
    Public Function Previous(Of TSource)(source As IEnumerable(Of TSource), currentItem As TSource) As TSource
        Return source.Previous(source.ToList.IndexOf(currentItem))
    End Function
    ''' <summary>
    ''' Item after the given position. For {a,b,c}, index 0 gives b, while the last index, a
    ''' negative one or one beyond the end gives Nothing. The item overload passes IndexOf, so an
    ''' item that is not found (-1) also gives Nothing.
    ''' </summary>
    <Extension()>
    Public Function [Next](Of TSource)(source As IEnumerable(Of TSource), index As Integer) As TSource

        If source.Count() - 1 <= index OrElse index < 0 Then
            Return Nothing
        Else
            Return source.ToList(index:=index + 1)
        End If
    End Function
    <Extension()>
    Public Function [Next](Of TSource)(source As IEnumerable(Of TSource), currentItem As TSource) As TSource
        Return source.Next(source.ToList.IndexOf(currentItem))
    End Function
    ''' <summary>
    ''' Like Next but returns defaultValue at the end or for an invalid index.
    ''' </summary>
    <Extension()>
    Public Function NextOrDefault(Of TSource)(source As IEnumerable(Of TSource), index As Integer, defaultValue As TSource) As TSource
        If source.Count() - 1 <= index OrElse index < 0 Then
            Return defaultValue
        Else
            Return source.ToList(index:=index + 1)
        End If
    End Function
    <Extension()>
    Public Function NextOrDefault(Of TSource)(source As IEnumerable(Of TSource), currentItem As TSource, defaultValue As TSource) As TSource
        Return source.NextOrDefault(source.ToList.IndexOf(currentItem), defaultValue)
    End Function
    ''' <summary>
    ''' Returns the following item, or currentItem itself when it is last or not in the sequence.
    ''' </summary>
    <Extension()>
    Public Function NextOrSame(Of TSource)(source As IEnumerable(Of TSource), currentItem As TSource) As TSource
        Return source.NextOrDefault(currentItem, currentItem)
    End Function
    ''' <summary>
    ''' Builds a new collection of the same runtime type as source, which may be a subclass of T. It
    ''' fills it with the items that pass predicate through late-bound Add and keeps source's Parent
    ''' when the result is IParent.
    ''' </summary>
    <Extension()>
    Public Function Filtered(Of T As {Class, IList, New}, TItem)(source As T, predicate As Func(Of TItem, Boolean)) As T

        If source Is Nothing Then
            Return Nothing
        Else
            ' The instance comes from source's runtime type, which must have a public
            ' parameterless constructor.
            Dim result = Activator.CreateInstance(source.GetType)

            For Each item As TItem In DirectCast(source, IEnumerable)
                If predicate.Invoke(item) Then
                    result.Add(item)
                End If
            Next

            ' Only the result's type is tested; source is assumed to be IParent too, which holds
            ' because both have the same runtime type.
            If TypeOf result Is IParent Then
                CType(result, IParent).Parent = CType(source, IParent).Parent
            End If


            Return result
        End If

    End Function

    ''' <summary>
    ''' Adds each item through ICollection(Of TItem) and returns the same instance for chaining; a
    ''' source that does not implement that interface throws InvalidCastException.
    ''' </summary>
    <Extension()>
    Public Function AddItems(Of T As {Class, ICollection, New}, TItem)(source As T, _Items As IEnumerable(Of TItem)) As T
        For Each _item In _Items
            CType(source, ICollection(Of TItem)).Add(_item)
        Next
        Return source
    End Function


    ''' <summary>
    ''' Filters to elements of type T and casts them; Nothing elements are dropped because TypeOf
    ''' Nothing is False.
    ''' </summary>
    <Extension>
    Public Function Type(Of T)(source As IEnumerable(Of Object)) As IEnumerable(Of T)
        Return source.Where(Function(x) TypeOf x Is T).
                    Select(Function(x) DirectCast(x, T))
    End Function

    ''' <summary>
    ''' Runs action for each element in order; a Nothing source does nothing.
    ''' </summary>
    <Extension()>
    Public Sub ForEach(Of T)(source As IEnumerable(Of T), action As Action(Of T))
        If source Is Nothing Then Return
        For Each item As T In source
            action.Invoke(item)
        Next
    End Sub

    ''' <summary>
    ''' Deletes every entry that matches predicate. Matching keys are copied into a list first
    ''' because removing from a Dictionary while enumerating it throws.
    ''' </summary>
    <Extension()>
    Sub RemoveAll(Of TKey, TValue)(dict As Dictionary(Of TKey, TValue), predicate As Func(Of KeyValuePair(Of TKey, TValue), Boolean))
        If dict Is Nothing Then
            Throw New ArgumentNullException(NameOf(dict))
        End If
        If predicate Is Nothing Then
            Throw New ArgumentNullException(NameOf(predicate))
        End If

        Dim keysToRemove = dict.Where(predicate).Select(Function(pair) pair.Key).ToList()
        For Each key As TKey In keysToRemove
            dict.Remove(key)
        Next
    End Sub

    ''' <summary>
    ''' Pads the collection with new T instances or removes items from the end until Count equals
    ''' the target. From 5 to 3 it removes index 4 and then index 3; from 3 to 5 it adds two new
    ''' items.
    ''' </summary>
    <Extension()>
    Sub AdjustCount(Of T As New)(list As Collection(Of T), targetNumOfItems As Integer)

        Select Case True
            Case targetNumOfItems > list.Count()
                For i = list.Count + 1 To targetNumOfItems
                    list.Add(New T())
                Next
            Case targetNumOfItems < list.Count()
                ' Working from the end down keeps lower indices stable while removing.
                For i = list.Count To targetNumOfItems + 1 Step -1
                    list.RemoveAt(i - 1)
                Next
        End Select
    End Sub


    ''' <summary>
    ''' One-based position of the item within its parent. A Nothing item or parent gives -1+1=0, as
    ''' does an item the parent does not contain.
    ''' </summary>
    <Extension()>
    Function IndexNumber(item As IParent) As Integer
        Return If(item?.Parent?.IndexOf(item), -1) + 1
    End Function


#End Region

    ''' <summary>
    ''' Ascending order, evaluated lazily.
    ''' </summary>
    <Extension()>
    Function Sorted(source As IEnumerable(Of Double)) As IOrderedEnumerable(Of Double)
        Return source.OrderBy(Function(x) x)
    End Function
    ''' <summary>
    ''' Duplicates removed by exact equality, then sorted ascending.
    ''' </summary>
    <Extension()>
    Function Cleaned(source As IEnumerable(Of Double)) As IOrderedEnumerable(Of Double)
        Return source.Distinct.OrderBy(Function(x) x)
    End Function

    <Extension()>
    Public Function NotAny(Of TSource)(source As IEnumerable(Of TSource), predicate As Func(Of TSource, Boolean)) As Boolean
        Return Not source.Any(predicate)
    End Function

    ''' <summary>
    ''' Creates a T and returns the text of each public field's value, static ones included; a field
    ''' holding Nothing throws from ToString.
    ''' </summary>
    Public Function GetList(Of T As New)() As List(Of String)
        Dim type As Type = GetType(T)
        Dim obj As Object = Activator.CreateInstance(type)

        Return type.GetFields().Select(Function(p) p.GetValue(obj).ToString()).ToList()
    End Function

    ''' <summary>
    ''' First element of type T, or T's default when there is none.
    ''' </summary>
    <Extension()>
    Public Function First(Of T)(source As IEnumerable(Of Object)) As T
        Return source.OfType(Of T).FirstOrDefault()
    End Function

    ''' <summary>
    ''' Requires an exact runtime type of T, so subclasses of T do not count; when none matches, a
    ''' new T is returned.
    ''' </summary>
    <Extension()>
    Public Function FirstOrNew(Of T As New)(source As IEnumerable(Of Object)) As T
        Return source.OfType(Of T).FirstOrDefault(Function(X) X.GetType Is GetType(T), New T())
    End Function


    ''' <summary>
    ''' Treats range as ascending: it clamps filter to the first and last values and then returns
    ''' the largest value not above it. {1,2,5,10} with 3 gives 2, while 12 is clamped to 10 and
    ''' gives 10.
    ''' </summary>
    <Extension()>
    Function ItemLower(range As IEnumerable(Of Double), filter As Double) As Double
        ' The clamp guarantees a match for Last and for First in ItemUpper, so out-of-range
        ' filters return an endpoint instead of throwing.
        If filter < range.First Then filter = range.First
        If filter > range.Last Then filter = range.Last
        Return range.Last(Function(x) x <= filter)
    End Function

    <Extension()>
    Function ItemUpper(range As IEnumerable(Of Double), filter As Double) As Double
        If filter < range.First Then filter = range.First
        If filter > range.Last Then filter = range.Last
        Return range.First(Function(x) x >= filter)
    End Function

    ''' <summary>
    ''' Integer ranges are converted to doubles with Val and searched the same way; the result is
    ''' converted back to Integer.
    ''' </summary>
    <Extension()>
    Function ItemLower(range As IEnumerable(Of Integer), filter As Double) As Integer
        Return ItemLower(range.ToListOfDouble, filter)
    End Function

    <Extension()>
    Function ItemUpper(range As IEnumerable(Of Integer), filter As Double) As Integer
        Return ItemUpper(range.ToListOfDouble, filter)
    End Function

    ''' <summary>
    ''' Identity; the overload with an action runs it on the item and returns the item, so it can be
    ''' configured inline inside an expression.
    ''' </summary>
    <Extension()>
    Public Function [With](Of T)(item As T) As T
        Return item
    End Function

    <Extension()>
    Public Function [With](Of T)(item As T, action As Action(Of T)) As T
        action(item)
        Return item
    End Function

    ''' <summary>
    ''' False maps to Collapsed, not Hidden, so the element gives up its layout space.
    ''' </summary>
    <Extension()>
    Function ToVisibility(Source As Boolean) As Visibility
        Return If(Source = True, Visibility.Visible, Visibility.Collapsed)
    End Function

    ''' <summary>
    ''' Nothing is treated as False and gives Collapsed.
    ''' </summary>
    <Extension()>
    Function ToVisibility(Source As Boolean?) As Visibility
        Return If(Source.GetValueOrDefault, Visibility.Visible, Visibility.Collapsed)
    End Function

    <Extension()>
    Sub VisibilityUpdate(source As UIElement, [bool] As Boolean)
        source.Visibility = [bool].ToVisibility
    End Sub

    <Extension()>
    Function ToBoolean(Source As Visibility) As Boolean
        Return Source = Visibility.Visible
    End Function

    ''' <summary>
    ''' Best-effort conversion: Nothing gives 0 and a Parameter gives its Value. Anything else is
    ''' parsed from ToString with the current culture, and a failed parse leaves 0.
    ''' </summary>
    <Extension()>
    Public Function ConvertToDouble(Obj As Object) As Double
        If Obj Is Nothing Then Return 0.00

        If TypeOf Obj Is Parameter Then Return CType(Obj, Parameter).Value

        Dim doubleValue As Double = 0.00
        ' TryParse writes 0 on failure, so unparsable text returns 0 rather than raising.
        If Not Double.TryParse(Obj.ToString, doubleValue) Then
        End If
        Return doubleValue

    End Function

    ''' <summary>
    ''' Joins count copies of str; 0 gives an empty string, and a negative count throws from
    ''' Enumerable.Repeat.
    ''' </summary>
    <Extension()>
    Function Repeat(str As String, count As Integer) As String
        Return String.Join("", Enumerable.Repeat(str, count))
    End Function

    ''' <summary>
    ''' True for non-generic IList or any implemented IList(Of X).
    ''' </summary>
    <Extension()>
    Function IsList(type As Type) As Boolean
        If type Is Nothing Then Throw New ArgumentNullException(NameOf(type))

        If GetType(IList).IsAssignableFrom(type) _
        Then Return True

        For Each [interface] In type.GetInterfaces()
            If [interface].IsGenericType AndAlso GetType(IList(Of)) = [interface].GetGenericTypeDefinition() Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Works out what a collection type holds, testing in a fixed order. First any IEnumerable(Of
    ''' X), then DictionaryEntry for non-generic dictionaries. Next a typed Item(Integer) indexer on
    ''' IList types, then a typed single-argument Add on ICollection types. Any other enumerable
    ''' falls back to Object, and anything else to Nothing. List(Of Integer) gives Integer, and
    ''' ArrayList gives Object.
    ''' </summary>
    <Extension()>
    Function GetCollectionElementType(type As Type) As Type
        If type Is Nothing Then Throw New ArgumentNullException(NameOf(type))

        Dim ienumerableType As Type = GetType(IEnumerable(Of))
        For Each [interface] In type.GetInterfaces()
            If [interface].IsGenericType AndAlso [interface].GetGenericTypeDefinition() = ienumerableType Then
                Return [interface].GetGenericArguments()(0)
            End If
        Next

        ' Checked after IEnumerable(Of) so generic dictionaries report KeyValuePair through their
        ' generic interface instead.
        If GetType(IDictionary).IsAssignableFrom(type) Then
            Return GetType(DictionaryEntry)
        End If

        ' Indexers typed as Object are skipped so a typed overload, if present, decides the
        ' element type.
        If GetType(IList).IsAssignableFrom(type) Then
            For Each prop In type.GetProperties()
                If "Item" = prop.Name AndAlso GetType(Object) <> prop.PropertyType Then
                    Dim ip = prop.GetIndexParameters()
                    If 1 = ip.Length AndAlso GetType(Int32) = ip(0).ParameterType Then
                        Return prop.PropertyType
                    End If
                End If
            Next
        End If

        If GetType(ICollection).IsAssignableFrom(type) Then
            For Each meth In type.GetMethods()
                If "Add" = meth.Name Then
                    Dim ip = meth.GetParameters()
                    If 1 = ip.Length AndAlso GetType(Object) <> ip(0).ParameterType Then
                        Return ip(0).ParameterType
                    End If
                End If
            Next
        End If

        ' Reached only by non-generic enumerables with no typed indexer or Add.
        If GetType(IEnumerable).IsAssignableFrom(type) Then
            Return GetType(Object)
        End If

        Return Nothing
    End Function


    ''' <summary>
    ''' Projects each item to a number and appends a footer row. When footer is NaN (the default)
    ''' the footer is the sum of the column, so {2,3} gives {2,3,5}; otherwise the given footer is
    ''' appended.
    ''' </summary>
    <Extension()>
    Function TableList(Of T As New)(listOfItems As IEnumerable(Of T), selector As Func(Of T, Double), Optional footer As Double = Double.NaN) As List(Of Double)
        Dim ListInDouble As List(Of Double) = listOfItems.Select(selector).ToList
        ListInDouble.Add(If(Double.IsNaN(footer), ListInDouble.Sum, footer))
        Return ListInDouble
    End Function

    ''' <summary>
    ''' Same projection, but with a text footer, so the column is returned as objects.
    ''' </summary>
    <Extension()>
    Function TableList(Of T As New)(listOfItems As IEnumerable(Of T), selector As Func(Of T, Double), footer As String) As List(Of Object)
        Dim ListInDouble As IEnumerable(Of Double) = listOfItems.Select(selector)
        Dim ListInObject As List(Of Object) = ListInDouble.ToListOfObject
        ListInObject.Add(footer)
        Return ListInObject
    End Function

    ''' <summary>
    ''' Text column with footer appended; the default footer is an empty string.
    ''' </summary>
    <Extension()>
    Function TableList(Of T As New)(listOfItems As IEnumerable(Of T), selector As Func(Of T, String), Optional footer As String = "") As List(Of String)
        Dim ListInString As List(Of String) = listOfItems.Select(selector).ToList
        ListInString.Add(footer)
        Return ListInString
    End Function

    ''' <summary>
    ''' Wraps the projected values in a table column whose caption joins both headers on separate
    ''' lines.
    ''' </summary>
    <Extension()>
    Function Column(Of T As New)(listOfItems As IEnumerable(Of T), Header1 As String, Header2 As String, Unit_Sys As ClsUnit, selector As Func(Of T, Double)) As ClsTableCol
        Dim ListInDouble As IEnumerable(Of Double) = listOfItems.Select(selector)
        Dim ListInObject As List(Of Object) = ListInDouble.ToListOfObject
        Return New ClsTableCol(Header1, Header2, Unit_Sys, 2, 1, ListInObject, "ENGLISH", GlobalVars.UnitsGlobal, $"{Header1}{Environment.NewLine}{Header2}")
    End Function

    ''' <summary>
    ''' ByRef, so a Nothing list is replaced in the caller by a new one; appends the sum of the
    ''' items, or 0 when empty.
    ''' </summary>
    <Extension()>
    Sub AddSum(ByRef list As List(Of Double))
        If list Is Nothing Then list = New List(Of Double)

        If list.HasItems Then
            list.Add(list.Sum)
        Else
            list.Add(0)
        End If

    End Sub

    ''' <summary>
    ''' Moves every entity to the new layer in place and returns the same list.
    ''' </summary>
    <Extension()>
    Function LayerChange(entities As EntityList, NewLayerName As String) As EntityList
        For Each Entity As Entity In entities
            Entity.LayerName = NewLayerName
        Next
        Return entities
    End Function

    ''' <summary>
    ''' Snaps a vector to its dominant axis and keeps that component's sign and length. (1,-3,2)
    ''' gives (0,-3,0). Ties go to X first and then Y.
    ''' </summary>
    <Extension()>
    Function ToAxis(vector As Vector3D) As Vector3D
        ' Calculate the absolute value of each component
        Dim absoluteX As Double = Math.Abs(vector.X)
        Dim absoluteY As Double = Math.Abs(vector.Y)
        Dim absoluteZ As Double = Math.Abs(vector.Z)

        ' Determine which component has the largest absolute value
        If absoluteX >= absoluteY AndAlso absoluteX >= absoluteZ Then
            ' X component is largest
            Return New Vector3D(vector.X, 0, 0)
        ElseIf absoluteY >= absoluteX AndAlso absoluteY >= absoluteZ Then
            ' Y component is largest
            Return New Vector3D(0, vector.Y, 0)
        Else
            ' Z component is largest
            Return New Vector3D(0, 0, vector.Z)
        End If
    End Function
    ''' <summary>
    ''' Projects onto the XY plane by dropping Z.
    ''' </summary>
    <Extension()>
    Function ToListOfPoint2D(points As List(Of Point3D)) As List(Of Point2D)
        Return points.Select(Function(p) New Point2D(p.X, p.Y)).ToList
    End Function

    ''' <summary>
    ''' Regions overlap when Eyeshot's Region.Intersection returns at least one region.
    ''' </summary>
    <Extension()>
    Public Function IsOverlappingRegion(region1 As devDept.Eyeshot.Entities.Region, region2 As devDept.Eyeshot.Entities.Region) As Boolean
        Dim intersectionRegion() = devDept.Eyeshot.Entities.Region.Intersection(region1, region2)
        Dim IsOverlapping As Boolean = intersectionRegion IsNot Nothing AndAlso intersectionRegion.HasItems
        Return IsOverlapping
    End Function

    ''' <summary>
    ''' With exactly two points it returns the in-plane perpendicular (-dy, dx, 0) without
    ''' normalizing it: (0,0) to (2,0) gives (0,2,0). With three or more points it returns the unit
    ''' normal through the first three. Later points are ignored, and fewer than two points throw.
    ''' </summary>
    <Extension()>
    Function NormalVector(points As List(Of Point3D)) As Vector3D

        ' The two-point case is tested before the count check, so only 0 or 1 point reaches the
        ' exception.
        If points.Count = 2 Then
            ' Handle the case when there are only 2 points
            Dim dx As Double = points(1).X - points(0).X
            Dim dy As Double = points(1).Y - points(0).Y
            Return New Vector3D(-dy, dx, 0)

        ElseIf points.Count < 3 Then
            Throw New Exception("At least three points are required to define a plane.")

        Else
            ' Handle the case when there are at least 3 points
            Dim p1 As Point3D = points(0)
            Dim p2 As Point3D = points(1)
            Dim p3 As Point3D = points(2)

            Dim v1 As New Vector3D(p2.X - p1.X, p2.Y - p1.Y, p2.Z - p1.Z)
            Dim v2 As New Vector3D(p3.X - p1.X, p3.Y - p1.Y, p3.Z - p1.Z)

            ' Cross product of v1 and v2, whose direction follows the right-hand rule from p1→p2
            ' to p1→p3.
            Dim normal As New Vector3D(v1.Y * v2.Z - v1.Z * v2.Y, v1.Z * v2.X - v1.X * v2.Z, v1.X * v2.Y - v1.Y * v2.X)
            normal.Normalize()

            Return normal
        End If
    End Function

    ''' <summary>
    ''' Returns only the displacement perpendicular to original, scaled to offsetDistance. The
    ''' vector is turned 90° counter-clockwise and normalized. (3,0) with 2 gives (0,2), and a
    ''' negative distance offsets the other way.
    ''' </summary>
    <Extension()>
    Function Offset(original As Vector2D, offsetDistance As Double) As Vector2D
        ' Create a vector perpendicular to the original vector
        Dim p As Vector2D = New Vector2D(-original.Y, original.X)
        p.Normalize()

        ' Offset the original vector in the perpendicular direction
        ' to properly draw the thickness of the polyline regardless of its direction
        Dim offsetVector As Vector2D = p * offsetDistance

        Return offsetVector
    End Function

    ''' <summary>
    ''' Rotates vector about axis through point by the angle in radians using an Eyeshot
    ''' Transformation; the axis is normalized first.
    ''' </summary>
    <Extension()>
    Public Function Rotate(vector As Vector3D, angleInRadians As Double, axis As Vector3D, point As Point3D) As Vector3D
        ' Normalize the rotation axis
        Dim normalizedAxis As Vector3D = CType(axis.Clone(), Vector3D)
        normalizedAxis.Normalize()

        ' Create the rotation transformation
        Dim rotationTransformation As Transformation = New Transformation()
        rotationTransformation.Rotation(angleInRadians, normalizedAxis, point)

        ' Create a copy of the vector that will be rotated
        Dim rotatedVector As Vector3D = CType(vector.Clone(), Vector3D)

        ' Apply the rotation to the vector
        rotatedVector.TransformBy(rotationTransformation)

        ' Return the rotated vector
        Return rotatedVector
    End Function

    ''' <summary>
    ''' Builds a new entry of the same runtime type and fills it through UpdateAll from entry,
    ''' giving a separate object with the current state.
    ''' </summary>
    <Extension()>
    Function SnapShot(Of T As IEntry)(entry As T) As T
        Dim type = entry.GetType
        Dim snapShotEntry As T = Activator.CreateInstance(type)
        snapShotEntry.UpdateAll(entry)
        Return snapShotEntry
    End Function

    ''' <summary>
    ''' Sets the entry's Parameter and returns the same entry so calls can be chained.
    ''' </summary>
    <Extension()>
    Function ChangeParameter(Entry As IEntry, NewParameter As String) As IEntry
        Entry.Parameter = NewParameter
        Return Entry
    End Function

    <Extension()>
    Function ChangeDescription(Entry As IEntry, NewDescription As String) As IEntry
        Entry.Description = NewDescription
        Return Entry
    End Function


    ''' <summary>
    ''' The two methods split the visible, echo-enabled inputs. One set holds entries whose value is
    ''' a String longer than 13 characters; the other holds all the rest. Each filtered entry lands
    ''' in exactly one of them.
    ''' </summary>
    <Extension()>
    Public Function InputEchoLongStringValues(UIClass As IUserInput) As IEnumerable(Of IEntry)
        Return InputEchoFiltered(UIClass).Where(Function(x) IsValueLongString(UIClass, x))
    End Function

    <Extension()>
    Public Function InputEchoNonLongStringValues(UIClass As IUserInput) As IEnumerable(Of IEntry)
        Return InputEchoFiltered(UIClass).Where(Function(x) Not IsValueLongString(UIClass, x))
    End Function

    ''' <summary>
    ''' The value is read from UIClass through the entry's GetPropertyValue; values that are not
    ''' strings always fall into the short group.
    ''' </summary>
    Private Function IsValueLongString(UIClass As IUserInput, UI As IEntry) As Boolean
        Dim UIValue As Object = UI.GetPropertyValue(UIClass)
        Return TypeOf UIValue Is String AndAlso UIValue.Length > 13
    End Function



    ''' <summary>
    ''' Visible entries not marked ExcludedInputEcho, materialized into a list.
    ''' </summary>
    <Extension()>
    Public Function InputEchoFiltered(UIClass As IUserInput) As IEnumerable(Of IEntry)
        Return UIClass.UserInput.Where(Function(x) Not x.ExcludedInputEcho AndAlso x.IsVisible()).ToList
    End Function


    ''' <summary>
    ''' Flattens one level: IEntry items are kept and sequences of IEntry contribute their elements.
    ''' Everything else, including Nothing, is dropped.
    ''' </summary>
    <Extension()>
    Public Function IEntries(entries As IEnumerable(Of Object)) As IEnumerable(Of IEntry)
        Dim ListIEntries As New List(Of IEntry)
        For Each item In entries
            If TypeOf item Is IEntry Then
                ListIEntries.Add(item)
            ElseIf TypeOf item Is IEnumerable(Of IEntry) Then
                ListIEntries.AddRange(item)
            End If
        Next
        Return ListIEntries
    End Function
    ''' <summary>
    ''' Returns the item when Flag is True and Nothing otherwise, so a following AddByFlag or
    ''' similar null check can skip it.
    ''' </summary>
    <Extension()>
    Public Function AddFlag(Of T)(addItem As T, Flag As Boolean) As T
        Return If(Flag, addItem, Nothing)
    End Function

    ''' <summary>
    ''' Inline conditional; falseValue defaults to the type's default.
    ''' </summary>
    <Extension()>
    Public Function Conditional(Of T)(condition As Boolean, trueValue As T, Optional falseValue As T = Nothing) As T
        Return If(condition, trueValue, falseValue)
    End Function
    <Extension()>
    Public Function ToOutput(source As IEnumerable(Of ClsOutput_Collection)) As ClsOutput_Collection
        Dim newList As New ClsOutput_Collection
        newList.Add(source)
        Return newList
    End Function
    ''' <summary>
    ''' Maps exact upper-case result words to brushes; any other text, including "fail", is drawn
    ''' black.
    ''' </summary>
    <Extension()>
    Public Function ResultToColor(result As String) As System.Windows.Media.Brush
        Select Case result
            Case "FAIL"
                Return System.Windows.Media.Brushes.Red
            Case "PASS"
                Return System.Windows.Media.Brushes.Green
            Case "WARNING"
                Return System.Windows.Media.Brushes.Yellow
            Case Else
                Return System.Windows.Media.Brushes.Black
        End Select
    End Function

    ''' <summary>
    ''' Two Nothing images are equal and one Nothing image never equals another image. Otherwise
    ''' sizes must match and then every pixel must match exactly, compared as Color values.
    ''' </summary>
    <Extension()>
    Public Function IsEqual(image1 As System.Drawing.Image, image2 As System.Drawing.Image) As Boolean
        If image1 Is Nothing AndAlso image2 Is Nothing Then
            Return True
        ElseIf image1 Is Nothing AndAlso image2 IsNot Nothing Then
            Return False
        ElseIf image1 IsNot Nothing AndAlso image2 Is Nothing Then
            Return False
        End If

        ' Sizes are compared first so the pixel loop never indexes outside the second bitmap.
        If image1.Width <> image2.Width OrElse image1.Height <> image2.Height Then
            Return False
        End If

        ' Each image is copied into a Bitmap so GetPixel is available; Using disposes both even on
        ' the early Return from inside the loop.
        Using bmp1 As New System.Drawing.Bitmap(image1), bmp2 As New System.Drawing.Bitmap(image2)

        For x As Integer = 0 To bmp1.Width - 1
            For y As Integer = 0 To bmp1.Height - 1
                If bmp1.GetPixel(x, y) <> bmp2.GetPixel(x, y) Then
                    Return False
                End If
            Next
        Next
        End Using

        Return True
    End Function

#Region "Add Relative Point to Polylines"
    ''' <summary>
    ''' Appends a point offset from the current last point and returns the same list. From {(0,0)},
    ''' (2,3) then (1,0) appends (2,3) and then (3,3). On an empty or Nothing list the first point
    ''' is taken as absolute.
    ''' </summary>
    <Extension>
    Public Function AddRelative(value As List(Of Point2D),
        X As Double, Y As Double) As List(Of Point2D)
        If value.HasItems Then
            value.Add(value.Last + New Point2D(X, Y))
            Return value
        Else
            ' This branch returns a new list, so when the input was empty the caller's list stays
            ' empty and only the return value holds the point.
            Return New List(Of Point2D)({New Point2D(X, Y)})
        End If
    End Function
    ''' <summary>
    ''' Appends an absolute point to the same list and returns it for chaining.
    ''' </summary>
    <Extension>
    Public Function AddAbsolute(value As List(Of Point2D),
  X As Double, Y As Double) As List(Of Point2D)
        value.Add(New Point2D(X, Y))
        Return value
    End Function

#End Region
    ''' <summary>
    ''' Reflects each point across the horizontal line y = YValue, using y' = 2·YValue − y. With
    ''' YValue 1, (0,3) becomes (0,-1). The input is not changed.
    ''' </summary>
    <Extension>
    Public Function MirrorX(value As List(Of Point2D), Optional Forward As Boolean = False, Optional YValue As Double = 0) As List(Of Point2D)
        Dim MirrorList As New List(Of Point2D)
        ' Forward keeps the input order; the default walks backwards, so the mirrored list comes
        ' out reversed.
        If Forward Then
            For Count = 0 To value.Count - 1
                MirrorList.Add(New Point2D(value.Item(Count).X, ((2 * YValue) - value.Item(Count).Y)))
            Next
        Else
            For Count = value.Count - 1 To 0 Step -1
                MirrorList.Add(New Point2D(value.Item(Count).X, ((2 * YValue) - value.Item(Count).Y)))
            Next
        End If
        Return MirrorList
    End Function

#Region "Test"
    ''' <summary>
    ''' Reflects across the vertical line x = XValue, using x' = 2·XValue − x; the order rule is the
    ''' same as in MirrorX.
    ''' </summary>
    <Extension>
    Public Function MirrorY(value As List(Of Point2D), Optional Forward As Boolean = False, Optional XValue As Double = 0) As List(Of Point2D)
        Dim MirrorList As New List(Of Point2D)
        If Forward Then
            For Count = 0 To value.Count - 1
                MirrorList.Add(New Point2D((2 * XValue) - value.Item(Count).X, value.Item(Count).Y))
            Next
        Else
            For Count = value.Count - 1 To 0 Step -1
                MirrorList.Add(New Point2D((2 * XValue) - value.Item(Count).X, value.Item(Count).Y))
            Next
        End If
        Return MirrorList
    End Function

    ''' <summary>
    ''' Returns a new point shifted by (X, Y); the original point is unchanged.
    ''' </summary>
    <Extension>
    Public Function AddRelative(value As Point2D, X As Double, Y As Double) As Point2D
        Return value + New Point2D(X, Y)
    End Function
    <Extension>
    Public Function AddRelative(value As Point3D, X As Double, Y As Double, Z As Double) As Point3D
        Return value + New Point3D(X, Y, Z)
    End Function
    ''' <summary>
    ''' Reflects a single point about the X axis by negating Y, always about 0 regardless of any
    ''' offset.
    ''' </summary>
    <Extension>
    Public Function MirrorX(value As Point2D) As Point2D
        Return New Point2D(value.X, -value.Y)
    End Function
    <Extension>
    Public Function MirrorY(value As Point2D) As Point2D
        Return New Point2D(-value.X, value.Y)
    End Function

    ''' <summary>
    ''' ByRef, so the caller's variable is replaced by the shifted point.
    ''' </summary>
    <Extension>
    Public Sub Move(ByRef value As Point2D,
        X As Double, Y As Double)
        value += New Point2D(X, Y)
    End Sub


#End Region
#Region "Add Relative Point to Polylines 3D"

    ''' <summary>
    ''' Tests whether all points lie in the plane through the first three, using the unnormalized
    ''' cross product as the normal. Any set of up to three points counts as coplanar.
    ''' </summary>
    <Extension>
    Public Function IsCoplanar(points As List(Of Point3D)) As Boolean
        ' Three or fewer points always define a plane, so no test is needed.
        If points.Count < 4 Then Return True

        Dim p1 As Point3D = points(0)
        Dim p2 As Point3D = points(1)
        Dim p3 As Point3D = points(2)

        ' Calculate the normal vector of the plane formed by the first three points
        Dim v1 As New Vector3D(p1, p2)
        Dim v2 As New Vector3D(p1, p3)
        ' If the first three points are collinear this normal is zero, every dot product is zero
        ' and the result is True.
        Dim normal As Vector3D = Vector3D.Cross(v1, v2)

        ' Check if all other points lie on the plane defined by the first three points
        For i As Integer = 3 To points.Count - 1
            Dim p As Point3D = points(i)
            ' A point is on the plane when the vector from it to p1 is perpendicular to the
            ' normal; the 1e-6 threshold is absolute, so it scales with coordinate size and normal
            ' length.
            Dim v As New Vector3D(p, p1)
            Dim dot = Vector3D.Dot(normal, v)
            If Math.Abs(dot) > 0.000001 Then ' Check if the dot product is close to zero
                Return False ' Point p does not lie on the plane
            End If
        Next

        ' All points lie on the same plane
        Return True
    End Function


    ''' <summary>
    ''' 3D version of AddRelative: offsets from the last point, and on an empty or Nothing list
    ''' returns a new one-point list.
    ''' </summary>
    <Extension>
    Public Function AddRelative(value As List(Of Point3D),
        X As Double, Y As Double, Z As Double) As List(Of Point3D)
        If value.HasItems Then
            value.Add(value.Last + New Point3D(X, Y, Z))
            Return value
        Else
            Return New List(Of Point3D)({New Point3D(X, Y, Z)})
        End If
    End Function

    <Extension>
    Public Function AddAbsolute(value As List(Of Point3D),
X As Double, Y As Double, Z As Double) As List(Of Point3D)
        value.Add(New Point3D(X, Y, Z))
        Return value
    End Function

#End Region

    ''' <summary>
    ''' Reflects through the named coordinate plane. XY negates Z and XZ negates Y. Every other
    ''' Plane value, not only YZ, negates X.
    ''' </summary>
    <Extension>
    Public Function Mirror(value As Point3D, MirrorPlane As Plane) As Point3D
        Select Case MirrorPlane
            Case Plane.XY, Plane.YX
                Return value.MirrorXY
            Case Plane.XZ, Plane.ZX
                Return value.MirrorXZ
            Case Else
                Return value.MirrorYZ
        End Select
    End Function
    <Extension>
    Public Function MirrorXZ(value As Point3D) As Point3D
        Return New Point3D(value.X, -value.Y, value.Z)
    End Function
    <Extension>
    Public Function MirrorXY(value As Point3D) As Point3D
        Return New Point3D(value.X, value.Y, -value.Z)
    End Function
    <Extension>
    Public Function MirrorYZ(value As Point3D) As Point3D
        Return New Point3D(-value.X, value.Y, value.Z)
    End Function

    ''' <summary>
    ''' Returns a new list with every point translated; the input list is unchanged.
    ''' </summary>
    <Extension>
    Public Function Move(value As List(Of Point3D), PointMove As Point3D) As List(Of Point3D)
        Dim ListMove As New List(Of Point3D)
        For Each Point In value
            ListMove.Add(Point + PointMove)
        Next
        Return ListMove
    End Function
    <Extension>
    Public Function Move(value As Point3D, X As Double, Y As Double, Z As Double) As Point3D
        Return value + New Point3D(X, Y, Z)
    End Function
    <Extension>
    Public Function Move(value As List(Of Point3D), X As Double, Y As Double, Z As Double) As List(Of Point3D)
        Dim ListMove As New List(Of Point3D)
        For Each Point In value
            ListMove.Add(Point + New Point3D(X, Y, Z))
        Next
        Return ListMove
    End Function

    ''' <summary>
    ''' Returns a new list with each point mirrored through MirrorPlane; the overloads that follow
    ''' do the same for one fixed plane.
    ''' </summary>
    <Extension>
    Public Function Mirror(value As List(Of Point3D), MirrorPlane As Plane) As List(Of Point3D)
        Dim ListMirror As New List(Of Point3D)
        For Count = 0 To value.Count - 1
            ListMirror.Add(Mirror(value:=value.Item(Count), MirrorPlane:=MirrorPlane))
        Next
        Return ListMirror
    End Function
    <Extension>
    Public Function MirrorYZ(value As List(Of Point3D)) As List(Of Point3D)
        Dim ListMirror As New List(Of Point3D)
        For Count = 0 To value.Count - 1
            ListMirror.Add(MirrorYZ(value:=value.Item(Count)))
        Next
        Return ListMirror
    End Function
    <Extension>
    Public Function MirrorXY(value As List(Of Point3D)) As List(Of Point3D)
        Dim ListMirror As New List(Of Point3D)
        For Count = 0 To value.Count - 1
            ListMirror.Add(MirrorXY(value:=value.Item(Count)))
        Next
        Return ListMirror
    End Function
    <Extension>
    Public Function MirrorXZ(value As List(Of Point3D)) As List(Of Point3D)
        Dim ListMirror As New List(Of Point3D)
        For Count = 0 To value.Count - 1
            ListMirror.Add(MirrorXZ(value:=value.Item(Count)))
        Next
        Return ListMirror
    End Function
    ''' <summary>
    ''' Rotates a point about the axis through CenterPoint by an angle in degrees, converted to
    ''' radians by DegToRad. ByRef, so the caller's variable receives the rotated point.
    ''' </summary>
    <Extension>
    Public Sub Rotate(ByRef value As Point3D, CenterPoint As Point3D, RotationAxis As Vector3D, AngleDeg As Double)
        Dim Transform As New Transformation
        Dim AngleRad As Double = ValretroFunctions.DegToRad(AngleDeg)
        Transform.Rotation(AngleRad, RotationAxis, CenterPoint)
        value = Transform * value
    End Sub
    ''' <summary>
    ''' Same rotation with a different argument order; the value is also returned so it can be used
    ''' in expressions.
    ''' </summary>
    <Extension>
    Public Function Rotate(ByRef value As Point3D, AngleDeg As Double, CenterPoint As Point3D, RotationAxis As Vector3D) As Point3D
        Rotate(value, CenterPoint, RotationAxis, AngleDeg)
        Return value
    End Function
    ''' <summary>
    ''' Rotates every point of the list in place by the same angle, axis and center.
    ''' </summary>
    <Extension>
    Public Sub Rotate(ByRef Points As List(Of Point3D), CenterPoint As Point3D, RotationAxis As Vector3D, AngleDeg As Double)
        For Count = 0 To Points.Count - 1
            ' VB writes the ByRef result back through the Item property, so each list slot
            ' receives its rotated point.
            Rotate(Points.Item(Count), CenterPoint, RotationAxis, AngleDeg)
        Next
    End Sub


    ''' <summary>
    ''' Keeps parameters in the right-hand position of a two-per-row layout. With an even count a
    ''' blank is inserted first. Either way the parameter lands at an odd index: count 4 puts the
    ''' blank at 4 and the parameter at 5, and count 3 puts it at 3.
    ''' </summary>
    <Extension>
    Public Sub AddToRightColumn(ParameterCol As Entries, Parameter As Parameter)
        If ParameterCol.IsEven() Then
            ParameterCol.AddRange({PublicConst.Blank(), Parameter})
        Else
            ParameterCol.AddRange({Parameter})
        End If
    End Sub

    ''' <summary>
    ''' Chooses decimals for a moment from its kip-inch magnitude and returns the same object that
    ''' was passed in.
    ''' </summary>
    <Extension>
    Public Function KipInch2Column(ByRef Mom As Units.Moment) As Units.Moment
        Dim MomSys As Units.Moment = Mom
        With MomSys.KipInch
            Select Case True
                ' Thresholds are asymmetric: 12000 or -1500 get 0 places, 1500 or -150 get 1
                ' place, and 50 or -50 keep the default setting.
                Case .Value >= 10000 OrElse .Value <= -1000
                    MomSys.SetDefaultKipIn_KNcmPlace0 = True
                Case .Value >= 1000 OrElse .Value <= -100
                    MomSys.SetDefaultKipIn_KNcmPlace1 = True
                Case Else
                    MomSys.SetDefaultKipIn_KNcm = True
            End Select
        End With
        Return MomSys
    End Function

#Region "Grid Show"
    ''' <summary>
    ''' Shared "|" separator value with its Parameter name set; one instance serves all callers.
    ''' </summary>
    Public Property ColumnDivider As New Units.String With {.Value = "|", .Parameter = "ColumnDivider"}

    ''' <summary>
    ''' Adds UC to grid unless it is already there. If its current logical parent is another Grid it
    ''' is removed from that Grid first, because WPF refuses to add an element that already has a
    ''' logical parent.
    ''' </summary>
    <Extension>
    Public Sub Add(grid As System.Windows.Controls.Grid, UC As System.Windows.UIElement)
        If grid.Children.Contains(UC) Then Exit Sub
        ' Only a Grid parent is detached; an element held by another kind of container is not
        ' removed here, and the Add that follows would then fail.
        If (TryCast(System.Windows.LogicalTreeHelper.GetParent(UC), DependencyObject)) IsNot Nothing Then
            Dim tabControl As System.Windows.Controls.Grid = TryCast(System.Windows.LogicalTreeHelper.GetParent(UC), System.Windows.Controls.Grid)
            tabControl?.Children.Remove(UC)
        End If


        grid.Children.Add(UC)
    End Sub

    ''' <summary>
    ''' Makes UC the only visible child, adding it if needed; every other child is collapsed.
    ''' </summary>
    <Extension>
    Public Sub Show(grid As System.Windows.Controls.Grid, UC As System.Windows.UIElement)
        grid.Add(UC)
        For Each child As System.Windows.UIElement In grid.Children
            child.Visibility = (child Is UC).ToVisibility
        Next
    End Sub


#End Region


    ''' <summary>
    ''' Adds the item only when Flag is True, the item is not Nothing and the collection exists;
    ''' otherwise it silently does nothing.
    ''' </summary>
    <Extension>
    Public Sub AddByFlag(Of T)(source As ICollection(Of T), addItem As T, Flag As Boolean)
        If Flag = False Then Exit Sub
        If addItem Is Nothing Then Exit Sub
        If source Is Nothing Then Exit Sub
        source.Add(addItem)

    End Sub


    ''' <summary>
    ''' Removes sub/sup tags (keeping their text) and trims, with Nothing giving "". The result is
    ''' also "" when nothing but em dashes remain, so a lone "—" placeholder becomes empty.
    ''' </summary>
    <Extension>
    Public Function StripHTML(text As String) As String
        Dim Text4 As String = If(text?.Replace("<sub>", "").Replace("</sub>", "").Replace("<sup>", "").Replace("</sup>", "").Trim, "")
        ' A String is a sequence of characters, so HasItems False here means the text without
        ' dashes is empty.
        If Text4.Replace("—", "").HasItems = False Then Return ""
        Return Text4
    End Function

    ''' <summary>
    ''' Returns a new list of trimmed strings, leaving the input unchanged; a Nothing element
    ''' throws.
    ''' </summary>
    <Extension()>
    Public Function TrimCollection(StringCollection As List(Of String))
        Dim ReturnList As New List(Of String)
        For Each item In StringCollection
            ReturnList.Add(item.Trim)
        Next
        Return ReturnList
    End Function

End Module

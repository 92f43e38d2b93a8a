<Serializable()>
Public Class ValidationClass
    ''' <summary>
    ''' ValidationClass: settings and shared state for one tree-wide validation run.
    ''' </summary>
    Public Shared Property DisableGlobalValidation() As Boolean = False
    Public Property ProcessClass() As Boolean = True
    Public Property ProcessCollectionItems() As Boolean = True
    Public Property ProcessPropertyItems() As Boolean = True
    Public Property ProcessErrors() As Boolean = True

    ''' <summary>
    ''' Shared by every instance and cleared only by ValidateMaster, so a direct ValidateAll call
    ''' adds to the errors of the previous run.
    ''' </summary>
    Public Shared Property AllErrors() As List(Of CustomErrorType) = New List(Of CustomErrorType)
    Public Shared Property SearchedClasses() As List(Of String) = New List(Of String)
    Public Shared Property SearchedClassCounter() As Double = 0
    Public Shared Property NoParentCounter() As Double = 0

    'Sets all validation settings (class, collection, property, and errors) true or false on object of IValidation (those that are validated as part of the GlobalValidation)
    Public Shared Sub SetAll(source As IValidation, setting As Boolean)
        source.Validation.ProcessClass = setting
        source.Validation.ProcessCollectionItems = setting
        source.Validation.ProcessPropertyItems = setting
        source.Validation.ProcessErrors = setting
    End Sub
    Private Sub SetAll(setting As Boolean)
        ProcessClass = setting
        ProcessCollectionItems = setting
        ProcessPropertyItems = setting
        ProcessErrors = setting
    End Sub
    Public Sub EnableGlobal()
        SetAll(True)
    End Sub

    Public Sub DisableGlobal()
        SetAll(False)
    End Sub

    'Enables validation on the entry whose key matches keyValue and disables it on all others
    Public Shared Sub UpdateValidationList(list As Dictionary(Of String, IValidation), keyValue As String)
        For Each item In list
            If item.Key = keyValue Then
                item.Value.Validation.EnableGlobal()
            Else
                item.Value.Validation.DisableGlobal()
            End If
        Next
    End Sub

    Public Shared Property Indent() As Integer = 0
    ''' <summary>
    ''' Objects already visited in the current run. Cleared only by ValidateMaster, so a later
    ''' direct ValidateAll skips anything seen before.
    ''' </summary>
    Public Shared Property MasterList() As List(Of Object) = New List(Of Object)
    Public Shared Property ValidatingMaster() As Boolean = False

    'Validates all (using IValidation.Validate) on each source just like ValidateAll, adding errors to AllErrors
    Public Shared Sub ValidateMaster(ParamArray sources As IValidation())
        ValidatingMaster = True
        AllErrors.Clear()
        MasterList.Clear()
        SearchedClasses.Clear()
        SearchedClassCounter = 0
        NoParentCounter = 0
        For Each item In sources
            ValidateAll(item)
        Next
        ValidatingMaster = False
    End Sub

    'Validates all (using IValidation.Validate) on the IValidation passed and all subclasses and collections
    Public Shared Sub ValidateAll(source As IValidation)
        ' Skipping visited objects stops endless recursion when children refer back to each other
        ' or to their owners.
        If MasterList.Contains(source) Then
            Return
        End If
        MasterList.Add(source)
        Indent += 1
        Validation.ValidationGlobal = True
        SearchedClassCounter += 1
        ' Gives e.g. "3: " followed by the full type name for the third object reached in this
        ' run.
        Dim className As String = String.Format("{0}: {1}", SearchedClassCounter, source.GetType())
        Dim parTypeText As String = String.Format(" (P:{0})", If(source?.Parent?.GetType(), "None"))
        If source.Parent Is Nothing Then
            NoParentCounter += 1
        End If
        SearchedClasses.Add(className & parTypeText)

        ' Validate the class
        Try
            ' Validate exceptions are swallowed so that one failing object does not stop the rest
            ' of the walk.
            If source.Validation.ProcessClass Then
                source.Validate()
            End If
        Catch ex As Exception
        End Try

        ' Validate the subclasses (IValidation interfaced objects)
        Dim valClassPresent As Boolean = False
        Try
            If source.Validation.ProcessPropertyItems Then
                Dim properties = source.GetType().GetProperties()
                For Each prop In properties
                    Try
                        If prop.CanRead AndAlso GetType(IValidation).IsAssignableFrom(prop.PropertyType) Then
                            ' IEntry-typed properties, indexers and any name starting with
                            ' "parent" in any case are skipped, so the walk never climbs back to
                            ' an owner.
                            If prop.PropertyType Is GetType(IEntry) Then Continue For
                            If prop.Name = "Item" OrElse (prop.Name.Length >= 6 AndAlso prop.Name.ToUpper.Substring(0, 6) = "PARENT") Then Continue For
                            ' The attribute is matched by its type-name string, so it must keep
                            ' exactly this namespace and nested name.
                            If prop.GetCustomAttributes(True).Any(Function(x) x.ToString() = "ZalsaDex.Validation+NoGlobalValidate") Then
                                Continue For
                            End If
                            Dim subObject = CType(prop.GetValue(source, Nothing), IValidation)
                            If subObject IsNot Nothing Then
                                valClassPresent = False
                                ValidateAll(subObject)
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                Next
            End If
        Catch ex As Exception
        End Try

        ' Validate any collections (IValidation interfaced objects)
        Try
            If source.Validation.ProcessCollectionItems AndAlso TypeOf source Is Collections.IEnumerable Then
                ' Each element is cast to IValidation. An element of any other type throws, and
                ' the rest of the collection is then skipped.
                For Each element As IValidation In CType(source, Collections.IEnumerable)
                    valClassPresent = False
                    ValidateAll(element)
                Next
            End If
        Catch ex As Exception
        End Try

        ' Add the custom property errors to master error list
        Try
            ' The header stays empty unless ShowValretroMasterUser is true. The same message from
            ' different objects then collapses into one entry in AllErrors.
            Dim headerText = If(Valretro_ApplicationInfo.ShowValretroMasterUser(), $"{className}({SearchedClassCounter})", "")
            If source.Validation.ProcessErrors Then
                For Each cusPropertyError In source.PropertyCustomErrors
                    For Each cusError In cusPropertyError.Value
                        cusError.ValidationHeader = headerText
                        ' The lambda captures this object, so invoking Edit on the error reopens
                        ' the object that owns the property.
                        cusError.Edit = Function() source.Edit()
                        cusError.Source = source
                        AddUniqueError(cusError)
                    Next
                Next
                'This is needed to account for some objects item editing windows not being modeless.  For subclasses where validation list is accessed, this difference needs to be accounted for
                If TypeOf source Is PipeItemConfig Then
                    Dim source2 As PipeItemConfig = DirectCast(source, PipeItemConfig)
                    ' Measurement errors are tied to the owning config, so Edit reopens the config
                    ' rather than the measurement.
                    For Each measurement In source2.MeasurementsList
                        For Each cusError In measurement.PropertyCustomErrors
                            cusError.ValidationHeader = headerText
                            cusError.Edit = Function() source2.Edit()
                            cusError.Source = source2
                            AddUniqueError(cusError)
                        Next
                    Next
                End If
            End If
            Validation.ValidationGlobal = False
        Catch ex As Exception
        End Try

        ' Indent counts recursion depth and returns to its starting value once this object and its
        ' children are done.
        Indent -= 1
    End Sub

    Private Shared Sub AddUniqueError(subError As CustomErrorType)
        ' Duplicates are decided by header and message only. Severity and source are ignored, and
        ' the first error added is kept.
        If AllErrors.NotAny(Function(x) x.ValidationHeader = subError.ValidationHeader AndAlso x.ValidationMessage = subError.ValidationMessage) Then
            AllErrors.Add(subError)
        End If
    End Sub
End Class

Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports System.Windows.Controls
Imports System.Windows.Media

<Serializable>
Public Class WPFNotificationsBase
    Implements INotifyDataErrorInfo, INotifyPropertyChanged, IValidation, IParent, ISaveButton, IUserControl, ValretroFileIO.IFileIO, IRaisePropertyChanged

    Public ModelUpdateOnAllPropertyChanges As Boolean = False
    Public GridUpdateOnAllPropertyChanges As Boolean = False

    ''' <summary>
    ''' Handlers attached to this event are not serialized with the object.
    ''' </summary>
    <NonSerialized>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Public Sub RaisePropertyChanged(name As String) Implements IRaisePropertyChanged.RaisePropertyChanged
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(name))
        ' Every property change also signals a model update, except the three save-button
        ' notifications, so RaiseSaveButton never triggers ModelUpdated.
        If ModelUpdateOnAllPropertyChanges AndAlso Not name.In("HasErrors", "SaveEnabled", "SaveToolTips") Then
            RaiseEvent ModelUpdated()
        End If

    End Sub

    Public Event ModelUpdated()
    Public Sub RaiseModelUpdated()
        RaiseEvent ModelUpdated()
    End Sub

    Public Event KeyDiagramUpdated()
    Public Sub RaiseKeyDiagram()
        RaiseEvent KeyDiagramUpdated()
    End Sub

    Public Event GridUpdate()
    Public Sub RaiseGridUpdate()
        RaiseEvent GridUpdate()
    End Sub



#Region "USERCONTROL"

    Public Overridable Property IsRowVisible As Boolean = True

    <NonSerialized>
    Private _UserControlEnglish As UserControl
    <NonSerialized>
    Private _UserControlMetric As UserControl

    Public Overridable ReadOnly Property UserControl As UserControl Implements IUserControl.UserControl
        Get
            ' Each unit system has its own control, built on first use and then reused. Both
            ' fields are NonSerialized, so they are rebuilt after the object is deserialized.
            If GlobalVars.UnitsGlobal = "ENGLISH" Then
                If Me._UserControlEnglish Is Nothing Then
                    Me._UserControlEnglish = New UCUserInput(Me, "Parameters", "Description", "Value", "Units", True, True, True, True, 10)
                End If

                Return _UserControlEnglish
            Else
                If Me._UserControlMetric Is Nothing Then
                    Me._UserControlMetric = New UCUserInput(Me, "Parameters", "Description", "Value", "Units", True, True, True, True, 10)
                End If

                Return _UserControlMetric
            End If
        End Get
    End Property

#End Region 'USERCONTROL

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Keyed by property name; each list holds that property's errors and warnings.
    ''' </summary>
    Protected ReadOnly Property PropertyCustomErrors As Dictionary(Of String, List(Of CustomErrorType)) = New Dictionary(Of String, List(Of CustomErrorType)) Implements IValidation.PropertyCustomErrors

    Public ReadOnly Property MeasurementsList As List(Of IEntry) = New List(Of IEntry) Implements IValidation.MeasurementsList

#Region "Error Handling"

    Public Overridable Function ErrorColor() As Brush Implements IValidation.ErrorColor
        Return GetTabColor(Me)
    End Function

    Public Event ErrorsChanged As EventHandler(Of DataErrorsChangedEventArgs) Implements INotifyDataErrorInfo.ErrorsChanged

    ''' <summary>
    ''' Gets a value that indicates whether the entity has validation errors.
    ''' </summary>
    Public ReadOnly Property HasErrors As Boolean Implements INotifyDataErrorInfo.HasErrors, IValidation.HasErrors
        Get
            ' True when any property list or any measurement actually holds an issue; ClearErrors
            ' and ClearCollectionErrors leave the key in place even when its list becomes empty.
            Return PropertyCustomErrors.Any(Function(keyValuePair) keyValuePair.Value.Count > 0) OrElse MeasurementsList.Any(Function(measurement) measurement IsNot Nothing AndAlso measurement.PropertyCustomErrors.Cast(Of CustomErrorType)().Any())
        End Get
    End Property

    Public ReadOnly Property HasErrorType(severity As Severity) As Boolean Implements IValidation.HasErrorType
        Get
            Return PropertyCustomErrors.ToList.Any(Function(keyValuePair) keyValuePair.Value.Any(Function(customErrorType) customErrorType.Severity = severity)) OrElse MeasurementsList.Any(Function(measurement) measurement.HasErrorType(severity))
        End Get
    End Property


    ''' <summary>
    ''' Validates propertyName for all errors, including subitem errors and adds any errors to sourceErrors
    ''' </summary>
    ''' <param name="propertyName"></param>
    ''' <param name="sourceErrors">Pass in sourceErrors because we are copying sub errors into the sourceErrors, and we don't want to re-rerun validation, 
    '''   which clears errors and validates which can cause recursive calls back to this routine (when parent is validated)</param>
    ''' <param name="header"></param>
    Public Sub GetSubErrors(sourceErrors As Dictionary(Of String, List(Of CustomErrorType)), propertyName As String, header As String, Optional globalValidation As Boolean = True) Implements IValidation.GetSubErrors
        ' This item validates itself here; its errors are then copied into the caller's
        ' dictionary, so the caller does not re-run validation.
        Validate()

        If HasErrors Then
            If Not sourceErrors.ContainsKey(propertyName) Then
                sourceErrors(propertyName) = New List(Of CustomErrorType)
            End If
            For Each keyValuePair In PropertyCustomErrors
                For Each customErrorType In keyValuePair.Value
                    ' Example: header "Fill" and message "Missing file" give "Fill: Missing file";
                    ' a blank header adds no prefix.
                    Dim errorMsg As String = String.Concat(If(String.IsNullOrWhiteSpace(header), "", $"{header}: "), customErrorType.ValidationMessage)
                    sourceErrors(propertyName).Add(New CustomErrorType(errorMsg, customErrorType.Severity, globalValidation:=globalValidation))
                Next

            Next

            For Each measurement In MeasurementsList
                For Each customErrorType In measurement?.PropertyCustomErrors
                    Dim errorMsg As String = String.Concat(If(IsBlank(header), "", $"{header}: "), customErrorType.ValidationMessage)
                    sourceErrors(propertyName).Add(New CustomErrorType(errorMsg, customErrorType.Severity, globalValidation:=globalValidation))
                Next
            Next

        End If
    End Sub

    ''' <summary>
    '''  Adds errors from sub item to the property on the parent
    ''' </summary>
    ''' <param name="subItem"></param>
    ''' <param name="propertyName"></param>
    ''' <param name="header"></param>
    Public Sub GetErrors(subItem As IValidation, propertyName As String, Optional header As String = "", Optional globalValidation As Boolean = True)

        ' Nothing is validated or raised when there is no sub item or no property name.
        If subItem Is Nothing OrElse IsBlank(propertyName) Then
            Return
        End If

        'now validate the sub item, which in turn will validate its subitems
        subItem.GetSubErrors(PropertyCustomErrors, propertyName, header, globalValidation)

        'Then raise an error change to the affected proterty of the itemSelectd
        OnErrorsChanged(propertyName)
    End Sub

    ''' <summary>
    ''' Gets all errors for a given property on all child measurements
    ''' </summary>
    ''' <param name="propertyName"></param>
    ''' <returns></returns>
    ''' <remarks>Errors of an object are first obtained from the object and then child objects have their errors added (not replaced) 
    ''' to the list so that errors from the parent are not lost.</remarks>
    Protected Function GetErrors(propertyName As String) As IEnumerable _
      Implements INotifyDataErrorInfo.GetErrors
        Dim errors As New List(Of CustomErrorType)
        ' WPF asks with a null or empty name for entity-level errors; those always get an empty
        ' list here.
        If propertyName Is Nothing OrElse String.IsNullOrWhiteSpace(propertyName) Then
            Return errors
        End If

        'first get parent errors for property
        Dim entryErrors As New List(Of CustomErrorType)
        PropertyCustomErrors.TryGetValue(propertyName, entryErrors)

        ' TryGetValue sets entryErrors to Nothing when the key is missing.
        If entryErrors IsNot Nothing Then
            errors.AddRange(entryErrors)
        End If

        'now add child measurements, leaving parent errors in place
        For Each meas As IEntry In MeasurementsList.Where(Function(x) x.SourceBase = propertyName)
            For Each errorType As CustomErrorType In meas.PropertyCustomErrors
                errors.Add(errorType)
            Next
        Next
        Return errors
    End Function

    'used to simplify form load errors, so they don't need to call GetErrors()
    Protected Property SaveErrorMessage As String = "Saving"

    Protected Property SaveOKMessage As String = "Save edited values."


    ''' <summary>
    ''' Get Save tooltip for UI
    ''' </summary>
    Public ReadOnly Property SaveToolTips As String
        Get
            ' Header "Fill" gives "Fix Fill Errors before Saving: ..."; an empty header gives "Fix
            ' Errors before Saving: ...".
            Dim bheader As String = If(Header <> "", Header.Trim & " ", "")
            Dim errorToolTip As String = ""
            Dim warningToolTip As String = ""
            ' Any severity other than Error, including info entries, goes into the warnings
            ' section.
            For Each keyPair In PropertyCustomErrors.ToList
                For Each customErrorType In keyPair.Value
                    If customErrorType.Severity = Severity.Error Then
                        errorToolTip += $"{System.Environment.NewLine} - {customErrorType.ValidationMessage}"
                    Else
                        warningToolTip += $"{System.Environment.NewLine} - {customErrorType.ValidationMessage}"
                    End If
                Next
            Next
            For Each measurement In MeasurementsList
                For Each customErrorType In measurement?.PropertyCustomErrors
                    If customErrorType.Severity = Severity.Error Then
                        errorToolTip += $"{System.Environment.NewLine} - {customErrorType.ValidationMessage}"
                    Else
                        warningToolTip += $"{System.Environment.NewLine} - {customErrorType.ValidationMessage}"
                    End If
                Next
            Next
            If Not IsBlank(errorToolTip) Then
                errorToolTip = $"Fix {bheader}Errors before {SaveErrorMessage}: {errorToolTip}"
            End If

            If Not IsBlank(warningToolTip) Then
                warningToolTip = $"Review {bheader}Warnings before {SaveErrorMessage}: {warningToolTip}"
            End If

            ' A blank line separates the sections only when both are present.
            Dim newLine As String = If(Not IsBlank(errorToolTip) AndAlso Not IsBlank(warningToolTip), System.Environment.NewLine & System.Environment.NewLine, "")
            ' SaveOKMessage is shown only when HasErrors is False.
            Dim toolTipUpdate As String = If(HasErrors, errorToolTip + newLine + warningToolTip, SaveOKMessage)
            Return toolTipUpdate

        End Get
    End Property

    Public ReadOnly Property SaveEnabled As Boolean Implements ISaveButton.SaveEnabled
        Get
            ' Only Error severity blocks saving; warnings and info entries never do, and
            ' SaveOverRide enables save even with errors.
            Return Not HasErrorType(Severity.Error) OrElse SaveButtonHelper.SaveOverRide
        End Get
    End Property

    ''' <summary>Add error between property and error, such as missing file input for the fill parameter selected.
    ''' </summary>
    Public Sub AddIssue(propertyName As String, errorMessage As String, Optional severity As Severity = Severity.Error, Optional header As String = "", Optional collectionError As Boolean = False, Optional globalValidation As Boolean = True) Implements IValidation.AddIssue

        If Not PropertyCustomErrors.ContainsKey(propertyName) Then
            PropertyCustomErrors(propertyName) = New List(Of CustomErrorType)
        End If

        Dim bheader As String = If(IsBlank(header), "", $"{header}: ")

        ' Duplicates are found by exact text against the stored messages, which carry the
        ' header prefix, so the same prefixed text is compared.
        If PropertyCustomErrors(propertyName).Any(Function(customErrorType) customErrorType.ValidationMessage = $"{bheader}{errorMessage}") Then
            Exit Sub 'don't add duplicate error messages
        End If
        ' Example: header "Stack" with message "Must be > 0" is stored as "Stack: Must be > 0".
        Dim newErrorType As New CustomErrorType($"{bheader}{errorMessage}", severity, collectionError, globalValidation)

        PropertyCustomErrors(propertyName).Add(newErrorType)

        'Then raise an error change to the affected proterty of the itemSelectd
        OnErrorsChanged(propertyName)
    End Sub

    Protected Sub AddError(propertyName As String, errorMessage As String, header As String)
        AddIssue(propertyName, errorMessage, Severity.Error, header)
    End Sub

    Protected Sub AddWarning(propertyName As String, errorMessage As String, Optional header As String = "")
        AddIssue(propertyName, errorMessage, Severity.Warning, header)
    End Sub
    Protected Sub AddInfo(propertyName As String, errorMessage As String, Optional header As String = "")
        ' Info is stored with Warning severity, so it shows in the warnings section of the
        ' tooltip, but it is flagged as not part of global validation.
        AddIssue(propertyName, errorMessage, Severity.Warning, header, globalValidation:=False)
    End Sub

    Public Sub AddCollectionError(propertyName As String, errorMessage As String, Optional severity As Severity = Severity.Error)
        AddIssue(propertyName, errorMessage, severity, collectionError:=True)
    End Sub

    ''' <summary>Remove specific errors between property and error, such as missing file input for the fill parameter selected.
    ''' </summary>
    Public Sub ClearErrors(propertyName As String)
        For Each measurement In MeasurementsList.Where(Function(x) x.SourceBase = propertyName).ToList
            measurement.ClearErrors()
        Next
        If PropertyCustomErrors.ContainsKey(propertyName) Then
            Dim customErrorTypes As List(Of CustomErrorType) = PropertyCustomErrors(propertyName)
            ' Collection errors survive this call; only ClearCollectionErrors or
            ' ClearCollectionErrorsAll remove them.
            customErrorTypes.RemoveAll(Function(x) x.CollectionError = False)
            'Then raise an error change to the affected proterty of the itemSelectd
            OnErrorsChanged(propertyName)
        End If

    End Sub

    ''' <summary>Remove collection errors between property and error, such as missing file input for the fill parameter selected.
    ''' </summary>
    Public Sub ClearCollectionErrors(propertyName As String)

        If PropertyCustomErrors.ContainsKey(propertyName) Then
            Dim customErrorTypes As List(Of CustomErrorType) = PropertyCustomErrors(propertyName)
            customErrorTypes.RemoveAll(Function(x) x.CollectionError)

            'Then raise an error change to the affected proterty of the itemSelectd
            OnErrorsChanged(propertyName)
        End If

    End Sub


    Private Sub ClearAll(collectionError As Boolean)
        ' When there is nothing to clear, no events are raised and the save button is not
        ' refreshed.
        If PropertyCustomErrors.HasItems OrElse MeasurementsList.HasItems Then
            'The property names are stored first to avoid a dictionary enumeration error when raising the errors changed events in the next step.
            Dim propertyNames As List(Of String)

            If PropertyCustomErrors.HasItems Then
                'first get list of all property names that will be cleared before we remove them, so we can raise a property changed event for all of them.
                'Then remove all of them (not just the ones left over by the measurements loop below.
                propertyNames = PropertyCustomErrors.Select(Function(keyPair) keyPair.Key).ToList
                ' ClearAll(False) removes the ordinary errors and keeps collection errors;
                ' ClearAll(True) does the reverse.
                PropertyCustomErrors.ForEach(Sub(dict) dict.Value.RemoveAll(Function(x) x.CollectionError = collectionError))
                ' Keys left with no errors are dropped here, and only here.
                PropertyCustomErrors.RemoveAll(Function(dict) dict.Value.HasItems = False) 'remove keys with no errors

                ' Raised for every name captured before the removal, including keys just dropped,
                ' so bound controls clear their error display.
                For Each propertyName In propertyNames
                    RaiseEvent ErrorsChanged(Me, New DataErrorsChangedEventArgs(propertyName))
                Next
            End If

            ' Every measurement's errors are cleared whatever the collectionError flag is, so
            ' ClearCollectionErrorsAll also wipes measurement errors.
            For Each measurement In MeasurementsList.ToList
                measurement.ClearErrors()
            Next

            ' Only ErrorsChanged was raised per property above, not PropertyChanged.
            RaiseSaveButton() 'simplified for load errors, so we don't have to record changes on this level

        End If
    End Sub

    Public Sub ClearErrorsAll()
        ' Measurements are cleared here, skipping empty slots, and then cleared again inside
        ' ClearAll.
        For Each measurement In MeasurementsList.ToList
            If measurement Is Nothing Then
                Continue For
            End If
            measurement.ClearErrors()
        Next
        ClearAll(collectionError:=False)
    End Sub

    Public Sub ClearCollectionErrorsAll() Implements IValidation.ClearCollectionErrorsAll
        ClearAll(collectionError:=True)
    End Sub


    Public Sub RaiseSaveButton() Implements IRaisePropertyChanged.RaiseSaveButton
        RaisePropertyChanged("HasErrors")
        RaisePropertyChanged("SaveEnabled")
        RaisePropertyChanged("SaveToolTips")
    End Sub

    ''' <summary>
    ''' Raise error and property changed event to ensure the UI is updated
    ''' </summary>
    ''' <param name="propertyName"></param>
    ''' <remarks></remarks>
    Public Sub OnErrorsChanged(propertyName As String)

        ' Order: the binding error refresh first, then PropertyChanged for the property (which may
        ' raise ModelUpdated), then the save-button state.
        RaiseEvent ErrorsChanged(Me, New DataErrorsChangedEventArgs(propertyName))

        RaisePropertyChanged(propertyName)


        'update the user interface
        RaiseSaveButton()
    End Sub

    ''' <summary>
    ''' Validation starts disabled; a derived class must set this to False for it to run.
    ''' </summary>
    Private _DisableValidation As Boolean = True

    Property DisableValidation As Boolean Implements IValidation.DisableValidation
        Get
            ' The global switch overrides the local one; setting False here cannot re-enable
            ' validation while the global switch is on.
            Return ValidationClass.DisableGlobalValidation OrElse _DisableValidation
        End Get
        Set(value As Boolean)
            _DisableValidation = value
        End Set
    End Property

#End Region 'Error Handling



#Region "Validation"

    Private newPropertyValue As String
    Public Property NewProperty As String
        Get
            Return newPropertyValue
        End Get
        Set(value As String)
            newPropertyValue = value
        End Set
    End Property

    Public Overridable Property Header As String = "" Implements IValidation.Header

    <NoClone>
    Public Property Validation As ValidationClass = New ValidationClass Implements IValidation.Validation

    Public Overridable Sub ValidateSubItems() Implements IValidation.ValidateSubItems
    End Sub

    ''' <summary>
    ''' GetSubErrors calls this, so an item that does not override it contributes no errors of its
    ''' own.
    ''' </summary>
    Public Overridable Sub Validate() Implements IValidation.Validate
        'must be overwritten in derived class
    End Sub

    ''' <summary>
    ''' utility validation functions
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub ValidateParent()
        ' Parent is Object, so Validate is a late-bound call; the type check makes sure it exists.
        If Parent IsNot Nothing AndAlso TypeOf Parent Is IValidation Then
            Parent.Validate()
        Else
            'For now, do nothing. Might need to set a parent error flag in the future
        End If
    End Sub

    Public Overridable Function Edit() As Boolean Implements IValidation.Edit
        ' With no parent, the Nothing result converts to False.
        Return Parent?.Edit
    End Function

    Public Overridable Sub FileIO(prefix As String) Implements ValretroFileIO.IFileIO.FileIO
        'override in inherited classes
    End Sub

    Protected Overridable Sub ValidationElevationRange(topName As String, topValue As Double, bottomName As String, bottomValue As Double, header As String)

        ' Stack height comes from the global value only in the ValretroStack application and only
        ' when that value is nonzero; otherwise it equals topValue, so the above-stack checks
        ' cannot fire.
        Dim StackHt As Double = If(Valretro_ApplicationInfo.AppInfo.Name = "ValretroStack" AndAlso Not ElevationHelper.StackHtGlobal.IsZero, ElevationHelper.StackHtGlobal, topValue)
        UpdateIfClose(topValue, StackHt)
        UpdateIfClose(bottomValue, StackHt)

        UpdateIfClose(topValue, 0)
        UpdateIfClose(bottomValue, 0)

        UpdateIfClose(topValue, bottomValue)

        ClearErrors(topName)
        Dim topInput As String = $"({Unit.Elevation.Flex3.SendStrToForm(topValue, True, True)})"

        ' The first matching case wins, so a negative top reports only the below-bottom-of-stack
        ' error, even if it is also at or under the bottom elevation.
        Select Case topValue
            Case Is < 0
                AddError(topName, $"The Top Elevation {topInput} can not be below the bottom of the stack ({Unit.Elevation.Flex3.SendStrToForm(0, True, True)})", header)
            ' Equal top and bottom is an error, because a range needs nonzero height.
            Case Is <= bottomValue
                AddError(topName, $"The Top Elevation {topInput} can not be less than or equal to the bottom Elevation ({Unit.Elevation.Flex3.SendStrToForm(bottomValue, True, True)})", header)
            Case Is > StackHt
                AddError(topName, $"The Top Elevation {topInput} can not be above the top of the stack ({Unit.Elevation.Flex3.SendStrToForm(StackHt, True, True)})", header)
        End Select


        ClearErrors(bottomName)

        Select Case bottomValue
            Case Is < 0
                AddError(bottomName, $"The Bottom Elevation can not be below the bottom of the stack ({Unit.Elevation.Flex3.SendStrToForm(0, True, True)})", header)
            Case Is >= topValue
                AddError(bottomName, $"The Bottom Elevation can not be greater than or equal to the top Elevation ({Unit.Elevation.Flex3.SendStrToForm(topValue, True, True)})", header)
            Case Is > StackHt
                AddError(bottomName, $"The Bottom Elevation can not be above the top of the stack ({Unit.Elevation.Flex3.SendStrToForm(StackHt, True, True)})", header)
        End Select

    End Sub

    ''' <summary>
    ''' Validates the elevation to make sure it is not negative at the bottom of the stack or above the top of the stack.
    ''' </summary>
    ''' <remarks>
    ''' This is used for things like fill injection depth, single point input and a couple others. It is likely something that can be used in most places
    ''' that have an elevation input.
    ''' </remarks>
    Protected Overridable Sub ValidateElevation(elevpropname As String, elevvalue As Double, header As String)
        ' With no global stack height the value is its own limit, so only the below-zero check can
        ' fail.
        Dim StackHt As Double = If(ElevationHelper.StackHtGlobal.IsZero, elevvalue, ElevationHelper.StackHtGlobal)
        UpdateIfClose(elevvalue, StackHt)
        UpdateIfClose(elevvalue, 0)
        ClearErrors(elevpropname)
        Select Case elevvalue
            Case Is < 0
                AddError(elevpropname, $"The Elevation can not be below the bottom of the stack ({Unit.Elevation.Flex3.SendStrToForm(0, True, True)})", header)
            ' This is the accepted band and adds no error.
            Case 0 To StackHt
            Case Is > StackHt
                AddError(elevpropname, $"The Elevation can not be above the top of the stack ({Unit.Elevation.Flex3.SendStrToForm(ElevationHelper.StackHtGlobal, True, True)})", header)
            ' Reached only when the value matches none of the cases above, as with NaN, where
            ' every comparison is False.
            Case Else
                AddError(elevpropname, "Invalid Input in Top Elevation field", header)
        End Select
    End Sub

    Protected Sub ValidationNonZero(propname As String, propvalue As Double, headername As String)
        ClearErrors(propname)
        ' Zero is rejected too; the message uses the raw property name, for example "Width Must be
        ' > 0".
        If propvalue <= 0 Then
            AddError(propname, $"{propname} Must be > 0", headername)
        End If
    End Sub

    ''' <summary>
    ''' Generic Function for doing validation on Values - A properties value is compared to a comparison value using logic provided.
    ''' </summary>
    ''' <param name="propName">PropertyName of the item being validated</param>
    ''' <param name="propValue">Value of the item being validated</param>
    ''' <param name="Comparison">Comparison operator for the validation test</param>
    ''' <param name="comparisonValue">Value the property is being compared to</param>
    ''' <param name="Units">Units that will be used to display the error message</param>
    ''' <param name="headerName">Header of the Validation class being generated</param>
    ''' <param name="ErrorStringOverride">nothing is passed to use the default error message, something is passed to override the default error message.</param>
    ''' <param name="ClearError">indicates whether to clear any errors before this validation process</param>
    ''' <param name="Warning">Indicates whether to generate a warning or an error</param>
    ''' <remarks></remarks>
    Protected Sub ValueMeets(propName As String, propValue As Double, Comparison As String, comparisonValue As Double, Units As ClsUnit, headerName As String, Optional ErrorStringOverride As String = "", Optional ClearError As Boolean = True, Optional Warning As Boolean = False, Optional Tolerance As Double = 0.01)
        ' Passing False lets a second check add to the errors already recorded for the property;
        ' AcceptableRange relies on this for its maximum test.
        If ClearError Then 'Only want to clear errors if requested as we might only want to clear one but general "reject all tests" behavior
            ClearErrors(propName)
        End If
        'now do the test itself - any match here will result in a pass, everying else fails (causes an error message.)
        Select Case Comparison
            Case "<"
                '1 < 2

                If propValue < comparisonValue Then
                    Exit Sub
                End If
            Case "<=", "=<"
                '1 <= 2
                If IsLessThanOrEqual(propValue, comparisonValue, 0.01) Or IsMatch(propValue, comparisonValue, Tolerance) Then
                    Exit Sub
                End If
            Case ">"
                '2 > 1
                If propValue > comparisonValue Then
                    Exit Sub
                End If
            Case ">=", "=>"
                '1 >= 1
                If IsGreaterThanOrEqual(propValue, comparisonValue, 0.01) Or IsMatch(propValue, comparisonValue, Tolerance) Then
                    Exit Sub
                End If
            Case "="
                If IsMatch(propValue, comparisonValue, Tolerance) Then
                    Exit Sub
                End If
            Case Else
                Exit Sub
        End Select

        Dim unitstring As String = Units.SendStrToForm(comparisonValue, True, False)
        Dim ReqString As String = If(Warning, "Should typically", "Must")
        ' With an override, the operator and limit are appended in brackets after the custom text;
        ' without one, the message reads as propName, then "Must" or "Should typically", then
        ' "be", the operator and the formatted limit.
        Dim ErrorString As String = If(ErrorStringOverride <> "", $"{ErrorStringOverride} ({propName} {Comparison} {unitstring})", $"{propName} {ReqString} be {Comparison} {unitstring}")

        If Warning Then
            AddWarning(propName, ErrorString, headerName)
        Else
            AddError(propName, ErrorString, headerName)
        End If

    End Sub

    ''' <summary>
    ''' Each side reports either its error or its warning, never both. The minimum side clears
    ''' earlier errors and the maximum side appends, so a minimum and a maximum message can coexist.
    ''' Only "&gt;=" and "&gt;" are recognised as error-minimum operators; any other value goes
    ''' straight to the warning test. Example: error minimum 0, warning minimum 1, value 0.5 passes
    ''' the error test and gets the "would typically be &gt;= 1" warning.
    ''' </summary>
    Protected Sub AcceptableRange(propName As String, propValue As Double, ErrorMinimumValue As Double, ErrorMaximumValue As Double, WarningMinimumValue As Double, WarningMaximumValue As Double, Units As ClsUnit, headerName As String, Optional ErrorMinimumComparison As String = ">=", Optional ErrorMaximumComparison As String = "<=", Optional WarningMinimumComparison As String = ">=", Optional WarningMaximumComparison As String = "<=")
        'lowest value that is an error  - anonything below this is an error
        'greatest value that is a warning - anything between the error minimum and this is a warning
        'lowest value that is a warning
        'greatest value tht is an error
        If (ErrorMinimumComparison = ">=" AndAlso Not (propValue >= ErrorMinimumValue)) OrElse (ErrorMinimumComparison = ">" AndAlso Not (propValue > ErrorMinimumValue)) Then
            ValueMeets(propName, propValue, ErrorMinimumComparison, ErrorMinimumValue, Units, headerName, $"The value specified ({Units.SendStrToForm(propValue, True, False).Trim}) Must be {ErrorMinimumComparison} {Units.SendStrToForm(ErrorMinimumValue, True, False).Trim}")
        Else
            ValueMeets(propName, propValue, WarningMinimumComparison, WarningMinimumValue, Units, headerName, $"The value specified ({Units.SendStrToForm(propValue, True, False).Trim}) would typically be {WarningMinimumComparison} {Units.SendStrToForm(WarningMinimumValue, True, False).Trim}.  This won't prevent you from proceeding, but please confirm that the value entered is as intended.", Warning:=True)
        End If

        ' Only "<=" and "<" are recognised as error-maximum operators; any other value goes
        ' straight to the warning test.
        If (ErrorMaximumComparison = "<=" AndAlso Not (propValue <= ErrorMaximumValue)) OrElse (ErrorMaximumComparison = "<" AndAlso Not (propValue < ErrorMaximumValue)) Then
            ValueMeets(propName, propValue, ErrorMaximumComparison, ErrorMaximumValue, Units, headerName, $"The value specified ({Units.SendStrToForm(propValue, True, False).Trim}) Must be {ErrorMaximumComparison} {Units.SendStrToForm(ErrorMaximumValue, True, False).Trim}", ClearError:=False)
        Else
            ValueMeets(propName, propValue, WarningMaximumComparison, WarningMaximumValue, Units, headerName, $"The value specified ({Units.SendStrToForm(propValue, True, False).Trim}) Would typically be {WarningMaximumComparison} {Units.SendStrToForm(WarningMaximumValue, True, False).Trim}.  This won't prevent you from proceeding, but please confirm that the value entered is as intended.", ClearError:=False, Warning:=True)
        End If
    End Sub
    Protected Sub ValidationDescription(propname As String, propvalue As String, headername As String)
        ClearErrors(propname)
        If IsBlank(propvalue) Then
            ' The header goes into the message text rather than the header argument, so no
            ' "header: " prefix is added.
            AddWarning(propname, $"{headername}: A description can help make the output easier to understand.")
        End If
    End Sub

#End Region 'Validation

    ' The following is used to handle closing a child window when its parent is closed.
    Public Property ShowUC As Boolean Implements IUserControl.ShowUC
    Public Event VisibilityChanged As EventHandler Implements IUserControl.VisibilityChanged
    Public Sub RaiseVisibilityChanged()
        RaiseEvent VisibilityChanged(Me, New EventArgs())
    End Sub

    <NonSerialized>
    Private _parent As Object

    Public Overridable Property Parent As Object Implements IParent.Parent
        Get
            Return _parent
        End Get
        Set(Value As Object)
            _parent = Value
            ' Every assignment re-runs SetParentProperties, including re-assigning the same
            ' parent.
            Parents.SetParentProperties(Me)
        End Set
    End Property
    Public Function GetParentRoot() As IParentRoot Implements IParent.GetParentRoot
        Return FindParent(Of IParentRoot)(Me)
    End Function

    Private ReadOnly Property IsParentEnumerable As Boolean
        Get
            Return Parent IsNot Nothing AndAlso TypeOf Parent Is IEnumerable
        End Get
    End Property

    Public ReadOnly Property IsFirstItem As Boolean
        Get
            ' IndexOf is late-bound on the parent list.
            Return If(IsParentEnumerable, Parent?.IndexOf(Me) = 0, False)
        End Get
    End Property

    Public ReadOnly Property IsNotFirstItem As Boolean
        Get
            ' Also True when there is no list parent.
            Return Not IsFirstItem
        End Get
    End Property

    Protected ReadOnly Property GetElevation As Double
        Get
            ' Falls back to the global stack height unless the parent is a list and this item is
            ' an IElevation.
            If Not IsParentEnumerable OrElse Not TypeOf Me Is IElevation Then
                Return ElevationHelper.StackHtGlobal
            End If

            Dim listParent As IBindingList = DirectCast(Parent, IBindingList)

            ' Returns the elevation of the last item, for example 30 for items at 50 and 30; an
            ' empty list gives the global stack height.
            Return If(listParent.Count = 0, ElevationHelper.StackHtGlobal, DirectCast(listParent.Item(listParent.Count - 1), IElevation).Elevation)

        End Get
    End Property
End Class

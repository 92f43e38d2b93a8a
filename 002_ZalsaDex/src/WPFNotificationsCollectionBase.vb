' Base for WPF-bound collections that gathers validation issues from three places and exposes them
' through INotifyDataErrorInfo and save-button properties. The three sources are its own
' PropertyCustomErrors dictionary, the entries in MeasurementsList, and each item, cast to
' IValidation. Inserting an item first makes this collection the item's Parent, then validates the
' item unless validation is disabled. Adding, deleting, moving or resetting items re-runs
' Validate, guarded by ListChangeValidating. Issues enter through AddIssue and leave through the
' Clear methods, and each change raises ErrorsChanged plus HasErrors, SaveEnabled and SaveToolTips
' notifications. GetSubErrors flattens this collection's issues, and those of its items, into a
' parent's dictionary under one property name.
Imports System.ComponentModel
Imports System.Windows.Media

<Serializable>
Public MustInherit Class WPFNotificationsCollectionBase(Of T)
    Inherits BindingList(Of T)
    Implements INotifyDataErrorInfo
    Implements INotifyPropertyChanged
    Implements IValidation
    Implements IParent
    Implements ISaveButton
    Implements IUserControl
    Implements IItem0Required, IRaisePropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Raises PropertyChanged for whatever name is passed, without checking it. RaiseSaveButton and
    ''' OnErrorsChanged use it to refresh bindings.
    ''' </summary>
    Public Sub RaisePropertyChanged(name As String) Implements IRaisePropertyChanged.RaisePropertyChanged
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(name))
    End Sub

    ''' <summary>
    ''' Each item goes through MyBase.Add and so through the InsertItem override below. Every added
    ''' item gets its Parent set, may be validated, and raises its own ItemAdded, so validation runs
    ''' once per item rather than once for the whole range.
    ''' </summary>
    Overridable Sub AddRange(list As IEnumerable(Of T))
        Dim item As T
        For Each item In list
            MyBase.Add(item)
        Next
    End Sub

    ''' <summary>
    ''' The event carries no arguments, so listeners only learn that something changed.
    ''' </summary>
    Public Event ModelUpdated()
    Public Sub RaiseModelUpdated()
        RaiseEvent ModelUpdated()
    End Sub

    ''' <summary>
    ''' One cached control per unit system. Each is built on the first request made while that unit
    ''' setting is active and reused afterwards, so switching units returns a different instance
    ''' instead of rebuilding.
    ''' </summary>
    Private _UserControlEnglish As UCUserInputDG
    Private _UserControlMetric As UCUserInputDG

    Public Overridable ReadOnly Property UserControl As System.Windows.Controls.UserControl Implements IUserControl.UserControl
        Get
            ' Only the exact text "ENGLISH" selects the English cache; any other value falls to
            ' the metric one.
            If GlobalVars.UnitsGlobal = "ENGLISH" Then
                If _UserControlEnglish Is Nothing Then _UserControlEnglish = New UCUserInputDG(Me, False, True, False)
                Return _UserControlEnglish
            Else
                If _UserControlMetric Is Nothing Then _UserControlMetric = New UCUserInputDG(Me, False, True, False)
                Return _UserControlMetric
            End If
        End Get
    End Property

#Region "Validation"


#Region "PropertyCustomErrorMessages"
    ''' <summary>
    ''' Keys are property names. A key can keep an empty list after ClearErrors; only ClearAll drops
    ''' empty entries. Issues flagged CollectionError survive ClearErrors and are removed only by
    ''' ClearCollectionErrors or ClearAll(True).
    ''' </summary>
    Protected ReadOnly Property PropertyCustomErrors As New Dictionary(Of String, List(Of CustomErrorType)) Implements IValidation.PropertyCustomErrors
    ''' <summary>
    ''' Each entry carries its own PropertyCustomErrors. GetErrors and ClearErrors match an entry to
    ''' a property when its SourceBase equals the property name.
    ''' </summary>
    Public ReadOnly Property MeasurementsList As New List(Of IEntry) Implements IValidation.MeasurementsList

    Public Overridable Function ErrorColor() As System.Windows.Media.Brush Implements IValidation.ErrorColor
        Return GetTabColor(Me)
    End Function

#End Region

#Region "INotifyDataErrorInfo"
    Public Event ErrorsChanged As EventHandler(Of System.ComponentModel.DataErrorsChangedEventArgs) Implements System.ComponentModel.INotifyDataErrorInfo.ErrorsChanged

    ''' <summary>
    ''' Severity is ignored here: one warning anywhere makes this True, which is why SaveToolTips
    ''' and GetSubErrors still report warnings-only states.
    ''' </summary>
    Public ReadOnly Property HasErrors() As Boolean Implements System.ComponentModel.INotifyDataErrorInfo.HasErrors, IValidation.HasErrors
        Get
            ' Every item must implement INotifyDataErrorInfo or the Cast throws. A measurement
            ' makes this True only when it has errors.
            Return Items.Cast(Of INotifyDataErrorInfo).Any(Function(Item) Item.HasErrors) OrElse PropertyCustomErrors.Any(Function(keyPair) keyPair.Value.Count > 0) _
                OrElse MeasurementsList.Any(Function(measurement) measurement IsNot Nothing AndAlso measurement.PropertyCustomErrors.Any)
        End Get
    End Property
    ''' <summary>
    ''' Filters by severity across the dictionary, each item and each measurement. SaveEnabled asks
    ''' only for Severity.Error, so warnings never block saving.
    ''' </summary>
    Public ReadOnly Property HasErrorType(severity As Severity) As Boolean Implements IValidation.HasErrorType
        Get
            Return PropertyCustomErrors.Any(Function(keyValuePair) keyValuePair.Value.Any _
                (Function(customErrorType) customErrorType.Severity = severity)) OrElse
                Items.Cast(Of IValidation).Any(Function(validation1) validation1.HasErrorType(severity)) OrElse
                MeasurementsList.Any(Function(measurement) measurement.HasErrorType(severity))
        End Get
    End Property

    ''' <summary>
    ''' Pulls subItem's issues into this collection's dictionary under propertyName, then notifies.
    ''' A null subItem or a blank name does nothing. This overload is separate from the
    ''' INotifyDataErrorInfo GetErrors below.
    ''' </summary>
    Public Sub GetErrors(subItem As IValidation, propertyName As String, Optional header As String = "", Optional globalValidation As Boolean = True)
        If subItem Is Nothing OrElse IsBlank(propertyName) Then Return
        subItem.GetSubErrors(PropertyCustomErrors, propertyName, header, globalValidation)
        OnErrorsChanged(propertyName)
    End Sub

    ''' <summary>
    ''' Validates each item before copying its issues so they are current, and prefixes them with
    ''' this collection's Header. It raises no ErrorsChanged itself.
    ''' </summary>
    Protected Sub GetCollectionErrors(propertyName As String)
        For Each subItem As IValidation In Me
            subItem.Validate()
            subItem.GetSubErrors(PropertyCustomErrors, propertyName, Header)
        Next
    End Sub

    ''' <summary>
    ''' Validate runs first so the copied issues reflect current state. Each copy gets
    ''' CollectionError False and the caller's globalValidation, so the source flags are not carried
    ''' over. With header "Pipe" and an issue "Length required", the copy reads "Pipe: Length
    ''' required".
    ''' </summary>
    Public Sub GetSubErrors(sourceErrors As Dictionary(Of String, List(Of CustomErrorType)), propertyName As String, header As String, Optional globalValidation As Boolean = True) Implements IValidation.GetSubErrors

        Validate()

        ' A collection without issues adds nothing, and does not even create the key.
        If Not HasErrors Then Exit Sub

        ' The key is created here, only once there is something to add, so the Add calls below
        ' always find a list.
        If Not sourceErrors.ContainsKey(propertyName) Then sourceErrors(propertyName) = New List(Of CustomErrorType)

        For Each keyPair In PropertyCustomErrors
            For Each customErrorType In keyPair.Value
                Dim message = $"{If(IsBlank(header), "", $"{header}: ")}{customErrorType.ValidationMessage}"
                sourceErrors(propertyName).Add(New CustomErrorType(message, customErrorType.Severity, False, globalValidation))
            Next
        Next

        'measurementsList errors added here because there should be no measurement list if lists are used.
        For Each measurement In MeasurementsList
            For Each customErrorType In measurement?.PropertyCustomErrors
                Dim message = $"{If(IsBlank(header), "", $"{header}: ")}{customErrorType.ValidationMessage}"
                sourceErrors(propertyName).Add(New CustomErrorType(message, customErrorType.Severity, False, globalValidation))
            Next
        Next

        ' Recurses into each item with the same header, so nested issues carry this caller's
        ' header rather than the item's own.
        For Each subObject As IValidation In Me
            subObject.GetSubErrors(sourceErrors, propertyName, header, globalValidation)
        Next

    End Sub

    ''' <summary>
    ''' WPF calls this with the bound property name. A null or whitespace name returns an empty
    ''' list, so no object-level errors are reported. The result joins the dictionary list for that
    ''' name with the issues of measurements whose SourceBase matches.
    ''' </summary>
    Public Function GetErrors(ByVal propertyName As String) As IEnumerable Implements System.ComponentModel.INotifyDataErrorInfo.GetErrors
        Dim errorList As New List(Of CustomErrorType)
        If propertyName Is Nothing OrElse String.IsNullOrWhiteSpace(propertyName) Then Return errorList

        Dim customErrors As New List(Of CustomErrorType)
        ' On a miss TryGetValue sets customErrors to Nothing, which the next line checks.
        PropertyCustomErrors.TryGetValue(propertyName, customErrors)
        If customErrors IsNot Nothing Then errorList.AddRange(customErrors)

        For Each measurement In MeasurementsList.Where(Function(x) x.SourceBase = propertyName)
            For Each keyPair In measurement.PropertyCustomErrors
                errorList.Add(keyPair)
            Next
        Next

        Return errorList
    End Function
#End Region

    ''' <summary>
    ''' Used as the tooltip prefix, as the message prefix in GetCollectionErrors, and in the report
    ''' title.
    ''' </summary>
    Public Property Header As String = "" Implements IValidation.Header
    Protected Property SaveErrorMessage As String = "Saving"
    Protected Property SaveOKMessage As String = "Save edited values."
    ''' <summary>
    ''' Example: Header "Pumps", one own error "Flow missing", and row 2 holding only warnings. The
    ''' result is "Fix Pumps Errors before Saving:" with " - Flow missing", a blank line, then
    ''' "Review Pumps Warnings before Saving:" with " - Warnings In Row 2". When HasErrors is False,
    ''' SaveOKMessage is returned instead.
    ''' </summary>
    Public Overridable ReadOnly Property SaveToolTips As String
        Get
            Dim errorHeader = If(Header = "", "", $"{Header.Trim} ")
            Dim errors = ""
            Dim warnings = ""

            For Each keyPair In PropertyCustomErrors
                For Each customErrorType In keyPair.Value
                    If customErrorType.Severity = Severity.Error Then
                        errors &= $"{Environment.NewLine} - {customErrorType.ValidationMessage}"
                    Else
                        warnings &= $"{Environment.NewLine} - {customErrorType.ValidationMessage}"
                    End If
                Next
            Next

            For Each measurement In MeasurementsList
                For Each customErrorType In measurement.PropertyCustomErrors
                    If customErrorType.Severity = Severity.Error Then
                        errors &= $"{Environment.NewLine} - {customErrorType.ValidationMessage}"
                    Else
                        warnings &= $"{Environment.NewLine} - {customErrorType.ValidationMessage}"
                    End If
                Next
            Next

            ' Row numbers are shown 1-based. A row with both severities is listed only under
            ' errors.
            For row = 0 To Items.Count - 1
                Dim subValidation = CType(Me.Items(row), IValidation)
                If subValidation.HasErrors Then
                    If subValidation.HasErrorType(Severity.Error) Then
                        errors &= $"{Environment.NewLine} - Errors In Row {row + 1}"
                    Else
                        warnings &= $"{Environment.NewLine} - Warnings In Row {row + 1}"
                    End If
                End If
            Next

            If Not IsBlank(errors) Then errors = $"Fix {errorHeader}Errors before {SaveErrorMessage}: {errors}"
            If Not IsBlank(warnings) Then warnings = $"Review {errorHeader}Warnings before {SaveErrorMessage}: {warnings}"
            ' The blank line is inserted only when both sections have text.
            Dim linebreak = If(Not IsBlank(errors) AndAlso Not IsBlank(warnings), $"{Environment.NewLine}{Environment.NewLine}", "")

            Return If(HasErrors, $"{errors}{linebreak}{warnings}", SaveOKMessage)
        End Get

    End Property

    Public ReadOnly Property SaveEnabled As Boolean Implements ISaveButton.SaveEnabled
        Get
            ' SaveButtonHelper.SaveOverRide enables saving even while errors remain.
            Return Not HasErrorType(Severity.Error) OrElse SaveButtonHelper.SaveOverRide
        End Get
    End Property

#Region "PropertyCustomErrorMessages"
    ''' <summary>
    ''' The list for a name is created on first use. Duplicates are rejected through List.Contains,
    ''' so what counts as a duplicate depends on CustomErrorType's equality. Notifications fire only
    ''' when an issue is actually added.
    ''' </summary>
    Public Sub AddIssue(propertyName As String, errorMessage As String, Optional severity As Severity = Severity.Error,
                          Optional header As String = "", Optional collectionError As Boolean = False,
                          Optional globalValidation As Boolean = True) Implements IValidation.AddIssue

        If Not PropertyCustomErrors.ContainsKey(propertyName) Then PropertyCustomErrors(propertyName) = New List(Of CustomErrorType)

        Dim newError As New CustomErrorType(errorMessage, severity, collectionError, globalValidation)
        If Not PropertyCustomErrors(propertyName).Contains(newError) Then
            PropertyCustomErrors(propertyName).Add(newError)
            OnErrorsChanged(propertyName)
        End If
    End Sub

    ''' <summary>
    ''' These shortcuts fix the severity and the global-validation flag; AddInfo is the only one
    ''' that passes globalValidation False.
    ''' </summary>
    Protected Sub AddError(propertyName As String, errorMessage As String, Optional header As String = "")
        AddIssue(propertyName, errorMessage, Severity.Error, globalValidation:=True)
    End Sub
    Protected Sub AddWarning(propertyName As String, errorMessage As String, Optional header As String = "")
        AddIssue(propertyName, errorMessage, Severity.Warning, globalValidation:=True)
    End Sub
    Protected Sub AddInfo(propertyName As String, errorMessage As String, Optional header As String = "")
        AddIssue(propertyName, errorMessage, Severity.Warning, header, globalValidation:=False)
    End Sub
    ''' <summary>
    ''' CollectionError True lets the issue survive ClearErrors; ClearCollectionErrors or
    ''' ClearCollectionErrorsAll removes it.
    ''' </summary>
    Public Sub AddCollectionError(propertyName As String, errorMessage As String, Optional severity As Severity = Severity.Error)
        AddIssue(propertyName, errorMessage, severity, collectionError:=True)
    End Sub

    ''' <summary>
    ''' Clears matching measurements first, then drops only non-collection issues for the name. The
    ''' key stays even if its list becomes empty, and notifications go out even when nothing was
    ''' removed.
    ''' </summary>
    Protected Sub ClearErrors(propertyName As String)
        For Each measurement In MeasurementsList.Where(Function(x) x.SourceBase = propertyName)
            measurement.ClearErrors()
        Next

        If Not PropertyCustomErrors.ContainsKey(propertyName) Then Exit Sub
        Dim customErrorList = PropertyCustomErrors(propertyName)
        customErrorList.RemoveAll(Function(x) Not x.CollectionError)
        OnErrorsChanged(propertyName)
    End Sub
    ''' <summary>
    ''' Mirror of ClearErrors for collection-level issues only. It leaves measurements untouched.
    ''' </summary>
    Public Sub ClearCollectionErrors(propertyName As String)
        If Not PropertyCustomErrors.ContainsKey(propertyName) Then Exit Sub
        Dim customErrorList = PropertyCustomErrors(propertyName)
        customErrorList.RemoveAll(Function(x) x.CollectionError)
        OnErrorsChanged(propertyName)
    End Sub

    ''' <summary>
    ''' With nothing stored at all, it returns early and raises no save-button refresh.
    ''' </summary>
    Private Sub ClearAll(collectionError As Boolean)
        If Not PropertyCustomErrors.HasItems AndAlso Not MeasurementsList.HasItems Then Exit Sub

        If PropertyCustomErrors.HasItems Then
            ' Names are captured before empty entries are removed, so ErrorsChanged still reaches
            ' properties whose keys were just dropped and WPF re-queries them to find nothing.
            Dim propertyNames = PropertyCustomErrors.Select(Function(keyPair) keyPair.Key).ToList
            PropertyCustomErrors.ForEach(Sub(dict) dict.Value.RemoveAll(Function(x) x.CollectionError = collectionError))
            ' Empty entries are dropped.
            PropertyCustomErrors.RemoveAll(Function(dict) Not dict.Value.HasItems)
            For Each propertyName In propertyNames
                RaiseEvent ErrorsChanged(Me, New System.ComponentModel.DataErrorsChangedEventArgs(propertyName))
            Next
        End If

        ' Every measurement is cleared whatever collectionError says. Only one RaiseSaveButton
        ' follows, instead of a PropertyChanged per property as in OnErrorsChanged.
        For Each measurement In MeasurementsList.ToList
            measurement.ClearErrors()
        Next
        RaiseSaveButton()
    End Sub

    ''' <summary>
    ''' Skips null measurements here; ClearAll then removes the non-collection issues.
    ''' </summary>
    Public Sub ClearErrorsAll()
        For Each measurement In MeasurementsList.ToList
            If measurement Is Nothing Then Continue For
            measurement.ClearErrors()
        Next
        ClearAll(False)
    End Sub

    Public Sub ClearCollectionErrorsAll() Implements IValidation.ClearCollectionErrorsAll
        ClearAll(True)
    End Sub

    ''' <summary>
    ''' Clears collection-level issues on each item only, not on this collection itself.
    ''' </summary>
    Public Sub ClearSubCollectionErrorsAll()
        For Each subItem As IValidation In Me
            subItem.ClearCollectionErrorsAll()
        Next
    End Sub

#End Region
    ''' <summary>
    ''' These three names refresh everything the save button binds to.
    ''' </summary>
    Public Sub RaiseSaveButton() Implements IRaisePropertyChanged.RaiseSaveButton
        RaisePropertyChanged("HasErrors")
        RaisePropertyChanged("SaveEnabled")
        RaisePropertyChanged("SaveToolTips")
    End Sub

    ''' <summary>
    ''' ErrorsChanged goes first so WPF re-reads GetErrors; the property and save-button refreshes
    ''' follow.
    ''' </summary>
    Private Sub OnErrorsChanged(propertyName As String)
        RaiseEvent ErrorsChanged(Me, New System.ComponentModel.DataErrorsChangedEventArgs(propertyName))
        RaisePropertyChanged(propertyName)
        RaiseSaveButton()
    End Sub


#Region "IValidation"
    ''' <summary>
    ''' Defaults to True, so InsertItem skips item validation until a caller sets this False. The
    ''' global switch forces disabled regardless of this field.
    ''' </summary>
    Private _DisableValidation As Boolean = True
    Public Property DisableValidation As Boolean Implements IValidation.DisableValidation
        Get
            Return ValidationClass.DisableGlobalValidation OrElse _DisableValidation
        End Get
        Set(value As Boolean)
            _DisableValidation = value
        End Set
    End Property

    <Extensions.NoClone>
    Public Property Validation As New ValidationClass Implements IValidation.Validation
    Public Overridable Sub ValidateSubItems() Implements IValidation.ValidateSubItems
        For Each subItem As IValidation In Me
            subItem.Validate()
        Next
    End Sub

    ''' <summary>
    ''' The base only refreshes save-button bindings; derived classes override it to add issues.
    ''' </summary>
    Public Overridable Sub Validate() Implements IValidation.Validate
        RaisePropertyChanged("SaveEnabled")
        RaisePropertyChanged("SaveToolTips")
    End Sub

    ''' <summary>
    ''' Parent is typed Object, so the TypeOf check guards the late-bound Validate call.
    ''' </summary>
    Protected Sub ValidateParent()
        If Parent IsNot Nothing AndAlso TypeOf Parent Is IValidation Then
            Parent.Validate()
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Re-entry guard: while it is True, ListItemsChanged ignores further list changes, such as
    ''' ones made during Validate.
    ''' </summary>
    Public Property ListChangeValidating As Boolean = False

    Protected Property EditWindowWidth As Double = 500
    Protected Property EditWindowHeight As Double = 450
    ''' <summary>
    ''' With no Parent, the null-conditional yields Nothing, which the Boolean return turns into
    ''' False.
    ''' </summary>
    Public Overridable Function Edit() As Boolean Implements IValidation.Edit
        Return Parent?.Edit
    End Function

    ''' <summary>
    ''' With Count 3, index 3 returns True and index 2 returns False; negative indexes return False.
    ''' </summary>
    Function IndexOverEnd(index As Integer) As Boolean
        Return index > Count - 1
    End Function

    ''' <summary>
    ''' Only structural changes trigger validation; ItemChanged events from edits inside an item are
    ''' ignored.
    ''' </summary>
    Protected Overridable Sub ListItemsChanged(sender As Object, e As ListChangedEventArgs) Handles MyBase.ListChanged
        If ListChangeValidating OrElse Not e.ListChangedType.In _
            (ListChangedType.ItemAdded, ListChangedType.ItemDeleted, ListChangedType.ItemMoved, ListChangedType.Reset) Then Exit Sub
        ListChangeValidating = True
        Validate()
        RaisePropertyChanged("SaveEnabled")
        RaisePropertyChanged("SaveToolTips")
        ListChangeValidating = False
    End Sub

    ''' <summary>
    ''' Walks from the end so each RemoveAt does not shift indexes still to be tested. Each removal
    ''' raises ItemDeleted and so re-validates.
    ''' </summary>
    Public Overloads Function RemoveAll(match As Predicate(Of T)) As Integer
        Dim count = 0
        For index = Me.Count - 1 To 0 Step -1
            If match(Me(index)) Then
                Me.RemoveAt(index)
                count += 1
            End If
        Next
        Return count
    End Function

    ''' <summary>
    ''' Keeps only items inside the window above Bottom and up to Top. With Top 100 and Bottom 50,
    ''' elevations 50 and 101 are removed, while 75 and 100 stay. Range items stay only when TopElev
    ''' is at most Top and ElevBot is above Bottom. Failures are logged instead of thrown.
    ''' </summary>
    Public Sub ExtractionPrep()
        If Not LiftExtraction.Extract Then Exit Sub
        Try
            Dim type = Me.AsQueryable.ElementType
            If GetType(IElevation).IsAssignableFrom(type) Then
                Me.RemoveAll(Function(inst As IElevation) inst.Elevation > LiftExtraction.Top Or inst.Elevation <= LiftExtraction.Bottom)
            ElseIf GetType(IElevationRange).IsAssignableFrom(type) Then
                Me.RemoveAll(Function(inst As IElevationRange) inst.TopElev > LiftExtraction.Top Or inst.ElevBot <= LiftExtraction.Bottom)
            Else
                If Valretro_ApplicationInfo.IsValretroMasterUser Then Stop
            End If
        Catch ex As Exception
            ValretroLogAppend($"Error Extraction: {vbCrLf} {ex.Message}", False)
            If Valretro_ApplicationInfo.IsValretroMasterUser Then Stop
        End Try
    End Sub

    <System.Runtime.Serialization.OnDeserialized>
    Private Sub OnDeserialized(context As System.Runtime.Serialization.StreamingContext)
        '' reset the list changed event handler on deserialize
        Dim save = New List(Of T)(Me.Items)
        ' SetItem runs for each item before the handler is attached, so these re-assignments
        ' trigger no validation.
        Dim index = 0
        For Each item As T In save
            MyBase.SetItem(index, item)
            index += 1
        Next
        AddHandler Me.ListChanged, AddressOf ListItemsChanged
    End Sub

    ''' <summary>
    ''' Setting ShowUC does not raise VisibilityChanged; only RaiseVisibilityChanged does.
    ''' </summary>
    Public Property ShowUC As Boolean Implements IUserControl.ShowUC
    Public Event VisibilityChanged As EventHandler Implements IUserControl.VisibilityChanged
    Public Sub RaiseVisibilityChanged()
        RaiseEvent VisibilityChanged(Me, New EventArgs)
    End Sub

    Private _parent As Object

    ''' <summary>
    ''' After storing the value, the setter passes this collection to SetParentProperties on every
    ''' assignment.
    ''' </summary>
    Public Overridable Property Parent As Object Implements IParent.Parent
        Get
            Return _parent
        End Get
        Set(ByVal Value As Object)
            _parent = Value
            SetParentProperties(Me)
        End Set
    End Property
    ''' <summary>
    ''' Delegates the upward search to FindParent, starting from this collection.
    ''' </summary>
    Public Function GetParentRoot() As IParentRoot Implements IParent.GetParentRoot
        Return FindParent(Of IParentRoot)(Me)
    End Function

    ''' <summary>
    ''' The parent is assigned before the base insert, so ListChanged handlers already see it. An
    ''' item that does not implement IParent throws here and is never inserted.
    ''' </summary>
    Protected Overrides Sub InsertItem(index As Integer, item As T)
        CType(item, IParent).Parent = Me
        MyBase.InsertItem(index, item)
        If Not DisableValidation AndAlso TypeOf item Is IValidation Then
            CType(item, IValidation).Validate()
        End If
    End Sub

    Public Property OneItemRequired As Boolean = False Implements IItem0Required.OneItemRequired

    ''' <summary>
    ''' The table title joins RiserType and Header, so "R1 " and "Pumps" give "R1 Pumps".
    ''' ExcludeHeader leaves the title empty.
    ''' </summary>
    Protected Overridable Function InputEchoBuilderCollection(ByVal TOCLevel As Integer, ByVal RiserType As String, ByVal UIEntries As IEnumerable(Of IEntry), Optional ByVal Notes As IEnumerable(Of String) = Nothing, Optional ByVal ExcludeHeader As Boolean = False) As ClsOutput_Collection
        Dim PrimaryTable = New Reports.Add.ClsTableData(Me, TOCLevel, If(ExcludeHeader, "", $"{RiserType}{Header}"), Nothing, "", False, True, True)
        PrimaryTable.Cols.Add(UIEntries, Nothing, False)
        PrimaryTable.Notes.AddLine(Notes)

        Return PrimaryTable.Output(Nothing, True)
    End Function


#End Region
End Class

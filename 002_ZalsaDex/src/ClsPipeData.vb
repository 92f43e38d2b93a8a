Imports System.ComponentModel
Imports ZalsaDex.Enums
Imports ZalsaDex.PublicConst
Imports ZalsaDex.PublicUnits
Imports ZalsaDex.HelpBuilders
<Serializable>
Public Class ClsPipeData
    Inherits WPFNotificationsBase
    Implements IUserInput

    Private _NomDia As String
    Private _ActualOuterDia As Double
    Private _Thk As Double

#Region "Properties"

    ''' <summary>Location of pipe, measured from the top of the main stack to where pipe begins, vertically.</summary>
    Public Property Elev As New Units.Dimensionless(Me, "Elev", "Top Elevation where Pipe Begins.", ToolTips.Elevation("Pipe"), Sign.UnSigned, "Elev")
    ''' <summary>Nominal Pipe Size.  Holds the pipe diameter description with Inches and Metric Nominal diameters and then the metric designator [DN 150], for example.</summary>
    Public Property NomDia As String
        Get
            ' The first read stores the first listed size, so a blank value never reaches the
            ' lookups.
            If String.IsNullOrWhiteSpace(_NomDia) Then
                _NomDia = NomDiaList.First
            End If
            Return _NomDia
        End Get
        Set(value As String)
            _NomDia = value
            ' Resets Schedule to the first schedule listed for the new size, so a schedule from
            ' the old size never carries over. A "Custom" size gets "Custom".
            Schedule = ScheduleList(0)
        End Set
    End Property
    ''' <summary>Returns the List of Nominal Pipe Diameters by the White-Metric, designation. For Example: 5 inch [DN 125] 
    ''' So, items on list will show both White and Metric, designations.</summary>
    Public ReadOnly Property NomDiaList As IEnumerable(Of String)
        Get
            Return List_NomDiaDual
        End Get
    End Property
    Public Property Nom_Dia2UI As New UIDropDown(Me, "NomDia", "NomDia", "Select the nominal pipe diameter.  The nominal diameters are always listed in inches but the metric equivalent is listed also as Diameter Nominal (DN) in millimeters.  Selecting the nominal will result in the software using the correct actual diameter.  For example, If you select a nominal diameter of 6 inches [DN 150] then the actual diameter that will be used in the calculations will be 6.625 in [168.3 mm].  For a custom pipe size that is not shown on this list, please select 'Custom' and then manually enter the Actual Diameter and Thickness on this row.", "Nom_Dia2UI") With {.BindItemSource = NameOf(NomDiaList), .Description = "Nominal Diameter of Pipe"}
    Public Property Schedule As String = "Std"
    Public ReadOnly Property ScheduleList As List(Of Object)
        Get
            ' Reads the backing field, so while _NomDia is still Nothing this returns the Custom
            ' list even though NomDia would report the first size.
            If _NomDia IsNot Nothing AndAlso _NomDia.ToLower <> "custom" Then
                Return Schedule_List(_NomDia)
            Else
                Dim sList As New List(Of Object) From {"Custom"}
                Return sList
            End If
        End Get
    End Property
    Public Property ScheduleUI As New UIDropDown(Me, "Schedule", "Schedule", "Select the schedule of the pipe from the dropdown list.  The list will show only the schedules that are available for the nominal diameter selected.  Once the nominal diameter and schedule are selected, the corresponding pipe thickness will be shown in the appropriate field.  If the nominal diameter is chosen to be 'Custom', then this field is not required. ", "ScheduleUI") With {.BindItemSource = NameOf(ScheduleList), .Description = "Schedule of Pipe"}
    Public Property ActualOuterDia As Double
        Get
            ' For a listed size the typed value is kept but ignored. The table diameter is
            ' returned, or 0 if the size is unknown.
            If _NomDia Is Nothing OrElse _NomDia.ToLower = "custom" Then Return _ActualOuterDia
            Return GetActualOuterDiameter(_NomDia)
        End Get
        Set(value As Double)
            _ActualOuterDia = value
        End Set
    End Property
    ''' <summary>
    ''' Enabled only when NomDia is exactly "Custom", including its casing.
    ''' </summary>
    Public Property Actual_Outer_DiaUI As New UIEntry(Me, "ActualOuterDia", UITypes.Double, PublicUnits.Unit.Length.In_mm, "ActualOD", "The actual outer diameter of the pipe, based upon the nominal diameter selected.  This field is automatically determined unless the user has specified 'Custom' for nominal diameter, in which case the user will need to manually enter the actual outer diameter.", "Actual_Outer_DiaUI") With {.SetEnable = Function(x As ClsPipeData) x.NomDia = "Custom", .Description = "Actual Outer Diameter of Pipe"}
    Public Property Thk As Double
        Get
            If _NomDia Is Nothing OrElse _NomDia.ToLower = "custom" Then Return _Thk
            ' Returns 0 when this size has no such schedule.
            Return Thickness(_NomDia, Schedule)
        End Get
        Set(value As Double)
            _Thk = value
        End Set
    End Property
    Public Property ThkUI As New UIEntry(Me, "Thk", UITypes.Double, PublicUnits.Unit.Length.In_mm, "Thickness", "The wall thickness of the pipe based upon the Nominal Diameter and Schedule selected.  This field is automatically determined, unless the user specifies 'Custom' for nominal diameter, in which case the thickness will then need to be manually entered into this field.", "ThkUI") With {.SetEnable = Function(x As ClsPipeData) x.NomDia = "Custom", .Description = "Thickness of Pipe"}


#End Region

#Region "Methods"
    Public Overrides Sub Validate()
        ' Old errors are cleared first so that fixed inputs stop showing them.
        ClearErrorsAll()
        Header = "Pipe Lookup"
        If Not GlobalVars.DisableWPFOnlyValidation Then
            ValidateElevation("Flex3", _Elev, Header)
        End If
        ' Raised after validation so the bound fields show the new error state.
        IEntryHelper.RaisePropertyChangedAll(Me)
    End Sub
    ''' <summary>List of UIEntry</summary>
    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            Return {Elev, Nom_Dia2UI, ScheduleUI, Actual_Outer_DiaUI, ThkUI}
        End Get
    End Property

    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Return HelpBuilder.Standard(New ClsPipeData(), "Pipe Entry Help", "Piping Entry Help", "", "When a stack is constructed of pipe, this form can be used to look up the diameter and thickness based upon the Nominal Diameter and Schedule specified by the user.  The elevation is used to enter the pipe diameter and thickness in the correct place in the diameter and thickness list.", Nothing, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

    ''' <summary>
    ''' Shared initializers run before the body of Shared Sub New, which then replaces the
    ''' dictionaries with fresh ones.
    ''' </summary>
    Private Shared Property DtPipeData As DataTable = XMLResources.GetTable(My.Resources.PipeData, "PipeData")
    Private Shared Property Dict_Schedules As New Dictionary(Of String, List(Of Object)) 'Holds Schedule list per each nominaldiameter key value 
    Private Shared Property Dict_Thickness As New Dictionary(Of String, Double) 'Holds Thickness list per each nominaldiameter key value 
    Private Shared Property Dict_ActualDia As New Dictionary(Of String, Double) 'Actual Diameter list, made with NominalDiameterDual as the Key
    Private Shared Property Dict_NomDiaInch As New Dictionary(Of String, Double) 'Holds White as Key and inch as Value
    ''' <summary>This List contains NomDiaInch as Inch with White-Metric designations. 
    ''' Key values for the below dictionaries.  
    ''' Dict_NomDiaInch has NomDiaInch as key and inch NomDia as the value. Ex: [6 inch]=6
    ''' Dict_ActualDia has NomDiaInch as Key and inch ActualDiameter as the Value. Ex: [6 inch]=6.6250
    ''' </summary>
    Public Shared ReadOnly Property List_NomDiaDual As List(Of String)
    ''' <summary>This List contains Actual Dia in inch and its formatting is for usage with the In_Mm output method.
    ''' The formatting for the double ByVal is:  Numeric.  However, when the Formating is used:  5.In_Mm; it comes as String in UI and so changes need to be done to return an Actual Value.</summary>
    Private Shared ReadOnly Property List_ActDia As List(Of Object)
    Private Shared ReadOnly Property Pipe_Key(NomDiaDual As String, Sched As String) As String
        Get
            ' Only the schedule is lowercased, e.g. "6 inch [DN 150]" with "Std" gives "6 inch [DN
            ' 150]_std". Lookups must pass the size text exactly as it was stored.
            Return NomDiaDual.Trim & "_" & Sched.ToLower.Trim
        End Get
    End Property
    Public Shared ReadOnly Property GetActualOuterDiameter(NomDiaDual As String) As Double
        Get
            Return If(Dict_ActualDia.ContainsKey(NomDiaDual), Dict_ActualDia(NomDiaDual), 0)
        End Get
    End Property
    Public Shared ReadOnly Property GetNominalDiameter(NomDiaDual As String) As Double
        Get
            Return Dict_NomDiaInch(NomDiaDual)
        End Get
    End Property
    Public Shared ReadOnly Property GetNomDiaDual(ActualDia As Double) As String
        Get
            ' IndexOf compares boxed Doubles exactly, so any value that differs from a table
            ' diameter at all gives "Custom". The index is valid in List_NomDiaDual because both
            ' lists are filled in the same nominal order.
            Dim i As Integer = List_ActDia.IndexOf(ActualDia)
            Return If(i < 0, "Custom", List_NomDiaDual(i))
        End Get
    End Property

    Public Shared ReadOnly Property GetSchedule(NomDiaDual As String, ActualThickness As Double) As String
        Get
            If Dict_Schedules.ContainsKey(NomDiaDual) Then
                Dim Sched_List As List(Of Object) = Dict_Schedules(NomDiaDual)
                For i = 0 To Sched_List.Count - 1
                    ' Uses a tolerance of 0.01, and the first schedule in table order wins when
                    ' several have the same thickness.
                    If IsMatch(Thickness(NomDiaDual, Sched_List(i)), ActualThickness, 0.01) Then
                        Return Sched_List(i)
                    End If
                Next
                Return "Custom"
            Else
                Return "Custom" 'Noschedule
            End If
        End Get
    End Property

    Public Shared ReadOnly Property Thickness(nomDiaDual As String, schedule As String) As Double
        Get
            ' A blank schedule is looked up as "Std".
            If String.IsNullOrWhiteSpace(schedule) Then schedule = "Std"
            Dim PipeKey As String = Pipe_Key(nomDiaDual, schedule)
            Return If(Dict_Thickness.ContainsKey(PipeKey), Dict_Thickness(PipeKey), 0)
        End Get
    End Property

    Public Shared ReadOnly Property Schedule_List(nomDiaDual As String) As List(Of Object)
        Get
            If Dict_Schedules.ContainsKey(nomDiaDual) Then
                Return Dict_Schedules(nomDiaDual)
            Else
                ' An unknown size offers only "Std", which has no thickness entry unless that key
                ' exists.
                Return {"Std"}.ToListOfObject
            End If
        End Get
    End Property
    Public Shared ReadOnly Property NomDiaInch(NomDiaDual As String) As Double
        Get
            If NomDiaDual Is Nothing Then Return 0
            If NomDiaDual.ToLower.Contains("custom") Then Return 0
            Return Dict_NomDiaInch(NomDiaDual)
        End Get
    End Property
    Public Shared ReadOnly Property GetDiaDual(ByVal _NomDiaInch As String) As String
        Get
            ' Casing of "Custom" does not matter here. A nominal missing from the DN table gives
            ' an empty bracket, e.g. "0.375 inch []".
            Return If(_NomDiaInch.ToLower.Contains("custom"), _NomDiaInch, _NomDiaInch & $" inch [{GetMetricPipeDesignation(_NomDiaInch)}]")
        End Get
    End Property

    Shared Function GetMetricPipeDesignation(ByVal nominalDiameterInch As Double) As String
        Dim metricDesignations As New Dictionary(Of Double, Integer) From {
            {0.5, 15},
            {0.75, 20},
            {1, 25},
            {1.25, 32},
            {1.5, 40},
            {2, 50},
            {2.5, 65},
            {3, 80},
            {3.5, 90},
            {4, 100},
            {5, 125},
            {6, 150},
            {8, 200},
            {10, 250},
            {12, 300},
            {14, 350},
            {16, 400},
            {18, 450},
            {20, 500},
            {22, 550},
            {24, 600},
            {26, 650},
            {28, 700},
            {30, 750},
            {32, 800},
            {34, 850},
            {36, 900},
            {38, 950},
            {40, 1000},
            {42, 1050},
            {44, 1100},
            {46, 1150},
            {48, 1200},
            {50, 1250},
            {52, 1300},
            {54, 1350},
            {56, 1400},
            {58, 1450},
            {60, 1500}
        }

        Dim temp As Double = nominalDiameterInch

        ' Keys are matched exactly as Doubles, so 0.5 matches and 0.5000001 does not.
        If metricDesignations.ContainsKey(temp) Then
            Return $"DN {metricDesignations(temp)}"
        End If
        Return ""
    End Function
    Public Function Get_Dia_Dual(_NomDiaInch As Double) As String
        Return GetDiaDual(_NomDiaInch.ToString)
    End Function

    Shared Sub New()
        'Gets data from XML embed resources 
        'Sets actual DIa and NomDiaInc 
        'Sets key for the thickness, 
        'NomDiaInch and Schedule List data from Dictionaries and functions

#Region "Initialize Lists"
        Dim dv As New DataView(DtPipeData.Copy)
        Dim lsc_NomMet As New List(Of Object) 'Only has Meteric Values
        _List_ActDia = New List(Of Object)
        _List_NomDiaDual = New List(Of String)
        Dict_NomDiaInch = New Dictionary(Of String, Double)


        ' Distinct nominals in first-seen order, with "Custom" appended last. The loops below stop
        ' at Count - 2 to skip it, so it must stay at the end.
        Dim uniqueNomDia As DataTable = dv.ToTable(True, "NominalDiameter") 'so to add a custom one we first copy and then add custom
        uniqueNomDia.Rows.Add({"Custom"})
        Dim st As String
        For Each rw As DataRow In uniqueNomDia.Rows
            st = GetDiaDual(rw(0))
            List_NomDiaDual.Add(st)  'add dual list
            lsc_NomMet.Add(rw(0)) 'add onlyhavemet list

            If rw(0).ToString.ToLower.Contains("custom") = False Then
                ' "Custom" gets no entry here, so GetNominalDiameter throws for it, while
                ' NomDiaInch returns 0.
                Dict_NomDiaInch.Add(st, rw(0)) 'add dict each dual reference to its actual INch
            End If
        Next

#End Region

#Region "Initialize Dictionaries"
        Dict_Schedules = New Dictionary(Of String, List(Of Object))
        Dict_Thickness = New Dictionary(Of String, Double)
        Dict_ActualDia = New Dictionary(Of String, Double)

        For i As Integer = 0 To List_NomDiaDual.Count - 2 'no need to add for custom no actual dia
            Dim NomDiaDual As String = List_NomDiaDual(i)
            Dim nd As String = lsc_NomMet(i)
            For Each row As DataRow In DtPipeData.Rows
                If IsMatch(row("NominalDiameter"), nd, 0.01) Then
                    ' Only the first row for each nominal sets its actual diameter. This keeps
                    ' List_ActDia in the same order as List_NomDiaDual.
                    Dict_ActualDia.Add(NomDiaDual, row("ActualDiameter"))
                    List_ActDia.Add(Val(row("ActualDiameter")))
                    Exit For
                End If
            Next
        Next

        For K As Integer = 0 To List_NomDiaDual.Count - 2 'no need for custom
            Dim NomDiaDual As String = List_NomDiaDual(K)
            Dim nd As String = lsc_NomMet(K)
            Dim _Sched_List As New List(Of Object)
            For Each row As DataRow In DtPipeData.Rows
                ' Rows with a thickness of zero or less are left out, so their schedule is never
                ' offered.
                If IsMatch(row("NominalDiameter"), nd, 0.01) And row("Thickness") > 0 Then
                    ' Add throws on a repeated key, so the table must not repeat a nominal and
                    ' schedule pair (schedule compared without case). A throw here fails the whole
                    ' type on first use.
                    Dict_Thickness.Add(Pipe_Key(NomDiaDual, row("Schedule")), row("Thickness"))
                    _Sched_List.Add(row("Schedule"))
                End If
            Next
            ' A nominal with no row of positive thickness gets an empty list, and setting NomDia
            ' to it would then fail on ScheduleList(0). Every table nominal needs at least one
            ' such row.
            Dict_Schedules.Add(NomDiaDual, _Sched_List)
        Next
#End Region 'For Generating the ActualDia Lists

    End Sub

    Public Function ConvertActualToNominalDia(ActualOD As Double) As Double
        ' Snaps values within 0.01 to exactly 12.75, so they pass the limit below.
        If IsMatch(ActualOD, 12.75, 0.01) Then
            ActualOD = 12.75
        End If

        ' Only diameters up to 12.75 map to a table nominal. Larger values come back unchanged and
        ' are used as the nominal.
        If ActualOD <= 12.75 Then 'To make sure the ActualOD is in the list
            Dim diffList As New List(Of Double)
            For Each val As Double In List_ActDia
                diffList.Add(Math.Abs(val - ActualOD))
            Next

            ' Picks the table nominal whose actual diameter is closest, e.g. 6.6 is closest to
            ' 6.625 and gives 6. This relies on the keys enumerating in the order they were added,
            ' so that position i matches List_ActDia(i).
            Dim Actual_DiaDual As String = Dict_NomDiaInch.Keys(diffList.IndexOf(diffList.Min))

            Return Dict_NomDiaInch(Actual_DiaDual)
        End If

        Return ActualOD

    End Function

#End Region

End Class

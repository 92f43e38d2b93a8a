' Models a catalogue lifting shackle attached to a lug, checks it against the lug's load cases and
' checks the pin and jaw fit against the lug geometry. A shared static constructor reads the
' embedded shackle table once into a catalogue that every instance shares. The model button and
' the capacity drop-down pick a catalogue entry, and the pin diameter and jaw width are read from
' that entry. The full limit, the reduced limit and the governing resultant come from the parent
' lug's load cases through a side-load angle table. Validate then compares these values and the
' five clearance inputs, unless Manual is set, in which case all shackle checks are skipped.
Imports System.IO
Imports ZalsaDex
Imports ZalsaDex.HelpBuilders
Imports ZalsaDex.Globals
Imports ZalsaDex.FunctionsMath
Imports ZalsaDex.Units
Imports ZalsaDex.ValretroFileIo
Imports ZalsaDex.PublicUnits
Imports System.Windows
Imports ZalsaDex.IEntryHelper
Imports MathNet.Numerics.Statistics

<Serializable>
Public Class ClsShackle
    Inherits WPFNotificationsBase
    Implements IUserInput

    ''' <summary>
    ''' Shared by all instances and filled once by the shared constructor, so every shackle sees the
    ''' same rows.
    ''' </summary>
    Private Shared Property Shackle_DT As New DataTable
    Private Shared Property ShackleData As New ClsShackleEntryCollection
    Private Shared Property ShackleXMLData As New ClsShackleData
    ''' <summary>
    ''' Runs once per type before first use; the resource is parsed as XML and only its first table
    ''' is used.
    ''' </summary>
    Shared Sub New()
        Dim DS As New DataSet()
        DS.ReadXml(New StringReader(My.Resources.Shackle_Data))
        Shackle_DT = DS.Tables(0)
        Shackle_DT.TableName = "Shackle_Data"
        GetDataTable()
    End Sub

    Public Sub New()
        Header = "Shackle"
        _Shackle_Model = "G-2130/S-2130"
        _Capacity = "12.0"
        Manual.Value = False

        Defaults()
        DisableValidation = False
    End Sub

    Private Sub Defaults()
        Dmin.Inches.Value = 0.125
        Dmax.Inches.Value = 6
        Jmin.Inches.Value = 0.125
        Jmax.Inches.Value = 6
        Rmin.Inches.Value = 1.0
    End Sub

    ''' <summary>
    ''' Rebuilds the shared catalogue from the table, one entry per row. Clearing first means a
    ''' repeat call replaces the entries rather than duplicating them.
    ''' </summary>
    Private Shared Sub GetDataTable()
        ShackleData.Clear()
        For x = 0 To Shackle_DT.Rows.Count - 1
            With Shackle_DT.Rows(x)
                Dim Capacity As String = CStr(.Item("Capacity"))
                ' Strips a trailing unit word from the capacity, for example "12.0 Ton" splits at
                ' 'T' to "12.0 ", and the trailing space is later removed by Trim in CapacityList.
                If Capacity.Contains("Ton") Then Capacity = Capacity.Split("T"c)(0)
                Dim Model As String = CStr(.Item("Model"))
                Dim Size As String = CStr(.Item("Size"))
                Dim Description As String = CStr(.Item("Description"))
                ' Each numeric column is converted implicitly from the cell object, so every row
                ' must hold a number in each of these columns.
                Dim JawWidth As Double = .Item("Jaw_Width")
                Dim InsideDia As Double = .Item("Inside_Dia")
                Dim InsideDepth As Double = .Item("Inside_Depth")
                Dim ShackleDia As Double = .Item("shackle_dia")
                Dim BossSize As Double = .Item("boss_size")
                Dim FilletRad As Double = .Item("fillet_rad")
                Dim PinShoulderDia As Double = .Item("pin_shoulder_dia")
                Dim PinShoulder As Double = .Item("pin_shoulder")
                Dim PinLength As Double = .Item("pin_length")
                Dim PinHoleSize As Double = .Item("pin_holesize")
                Dim PinSize As Double = .Item("pin_size")
                Dim PinHeadFillet As Double = .Item("pinhead_fillet")
                Dim ClevisPinLength As Double = .Item("clevis_pin_length")
                Dim CapacityTons As Double = .Item("capacity_tons")
                ShackleData.Add(Capacity, Model, Size, Description, JawWidth, InsideDia, InsideDepth, ShackleDia, BossSize, FilletRad, PinShoulderDia, PinShoulder, PinLength, PinHoleSize, PinSize, PinHeadFillet, ClevisPinLength, CapacityTons)
            End With
        Next
    End Sub

    ''' <summary>
    ''' When set, the visibility lambdas below hide the catalogue fields, Dpin becomes editable and
    ''' Validate skips every shackle check.
    ''' </summary>
    Public Property Manual As New Units.Boolean(Me, "Manual", $"Manually Specify {Html.Subscript("D", "pin")}", "Checking this option indicates that you are manually going to specify the pin diameter of the shackle, and all other checks with regard to shackle dimensions are no longer performed.")

#Region "Shackle Type"

    Const TT_Capacity As String = "Select the capacity Of the shackle In Metric tons. This capacity should be greater than the maximum load which will be applied to the shackle. Please note that the load used should be a working load without any factors applied to it.  The shackle capacities already include adequate safety factors From the manufacturer Of the shackle."
    ''' <summary>  
    ''' Shackle Crosby Model Number(ex. G-2140)  
    ''' </summary>  
    Public Property Shackle_Model As String

    ''' <summary>
    ''' Shown only in catalogue mode; clicking it opens the model picker through ShackleModelClick.
    ''' </summary>
    Public Property Shackle_ModelUI As UIButton = New UIButton(Me, NameOf(Shackle_Model), "Model", "Select the Shackle model to be utilized.  Please note that G-213/S-213 and G-215/S-215 are not suitable if there is any side load (Load acting along the axis of the pin) present.  If either of those model types are selected and there is side load, then the shackle checks will automatically fail.") With {.Description = "Shackle Crosby Model Number ",
             .ClickMethod = AddressOf ShackleModelClick,
             .SetVisibility = Function(x As ClsShackle) Not x.Manual
              }

    Private Sub ShackleModelClick()
        Dim x As New WPFShackleModel
        ' The form names a model by its first part (G-2130); the catalogue by both (G-2130/S-2130).
        Dim picked = x.LunchForm(Shackle_Model?.Split("/"c)(0))
        Shackle_Model = If(ShackleData.FirstOrDefault(Function(e) e.Model.Split("/"c).Contains(picked))?.Model, picked)
        ' The capacity list depends on the model, and the Capacity getter may snap to a new value,
        ' so all three are refreshed together.
        RaisePropertyChanged(NameOf(Shackle_Model))
        RaisePropertyChanged(NameOf(CapacityList))
        RaisePropertyChanged(NameOf(Capacity))
    End Sub

    Private _Capacity As String

    ''' <summary>
    ''' Lists the distinct trimmed capacities that the catalogue holds for the current model, in
    ''' catalogue order; the drop-down binds to it.
    ''' </summary>
    Public ReadOnly Property CapacityList As IEnumerable(Of String)
        Get
            Return (From x As ClsShackleEntry In ShackleData
                    Where x.Model = Shackle_Model
                    Select x.Cap.Trim).Distinct
        End Get
    End Property

    Public Property Capacity As String
        Get
            ' Keeps the stored capacity consistent with the model. For example, after a model
            ' change, a capacity that the new model does not offer is replaced by that model's
            ' first capacity.
            If Not _Capacity.In(CapacityList) Then _Capacity = CapacityList.First
            Return _Capacity
        End Get
        Set(value As String)
            ' The setter validates at once, which is why the constructor and FileIO write the
            ' backing field directly.
            _Capacity = value
            Validate()
        End Set
    End Property

    Public Property Shackle_CapacityUI As UIDropDown = New UIDropDown(Me, NameOf(Capacity), "Cap", TT_Capacity) With {.Description = "Shackle Capacity (MTons)",
     .BindItemSource = NameOf(CapacityList),
         .SetVisibility = Function(x As ClsShackle) Not x.Manual}

    ''' <summary>
    ''' The catalogue row for the current capacity and model; DpinValue and JawWidth read their
    ''' values through it.
    ''' </summary>
    Public ReadOnly Property ShackleSelected As ClsShackleEntry
        Get
            Return ShackleXMLData.FindShackle(Capacity, Shackle_Model)
        End Get
    End Property

#End Region

#Region "Ratings"
    ''' <summary>
    ''' The full working load capacity that the shackle can lift.
    ''' </summary>
    ''' <returns></returns>
    Public Property FWLL As New Units.Force(Me, "FWLL", "Full Working Load Limit", "The full working load capacity that the shackle can lift.") With {
        .SetEnable = Function(x As ClsShackle) False,
        .SetVisibility = Function(x As ClsShackle) Not x.Manual,
        .BaseOverrideGet = Function(x As ClsShackle) Val(x.Capacity) * 2204}

    Public Property RWLL As New Units.Force(Me, "RWLL", "Reduced Working Load Limit", "The reduced Working Load Limit based upon the reduced working load limit based upon the side loading that is being applied to the lug.  This reduction is calculated using the recommended procedure provided by Crosby, in the Engineering section of their catalog.  All load cases entered have been checked, and the worst case reduced working load is displayed.") With {
        .SetEnable = Function(x As ClsShackle) False,
        .SetVisibility = Function(x As ClsShackle) Not x.Manual,
        .BaseOverrideGet = Function(x As ClsShackle)
                               ' These two models get a zero reduced limit when any load case has
                               ' side load. Validate relies on this zero to raise the model error.
                               If x.Parent Is Nothing Then
                                   ' Without a parent there is no lug to read loads from, so the
                                   ' reduced limit is zero.
                                   Return 0
                               ElseIf x.Loads.HasNoItems Then
                                   ' With no load cases there is nothing to reduce, so the full
                                   ' limit applies unchanged.
                                   Return x.FWLL.Pounds.Value
                               Else
                                   Dim ReducedLoads As New List(Of Double)
                                   For Each Ld In x.Loads
                                       ' Each case scales the full limit by its percentage
                                       ' reduction. For example a 15 percent reduction on 26448 lb
                                       ' gives 22480.8 lb.
                                       ReducedLoads.Add(x.FWLL.Pounds * (1 - x.ModelSideLoadReduction(Ld) / 100))
                                   Next
                                   ' The worst (smallest) reduced limit over all cases is the one
                                   ' reported.
                                   Return ReducedLoads.Minimum
                               End If
                           End Function}

    ''' <summary>
    ''' The parent lug's load cases, or an empty collection when there is no lug or it has none, so
    ''' callers can loop without a null check.
    ''' </summary>
    Public ReadOnly Property Loads As ClsPtLoad_Collection
        Get
            Dim LugX As ClsLug
            LugX = Parents.FindParent(Of ClsLug)(Me)
            If LugX?.Loads Is Nothing Then Return New ClsPtLoad_Collection
            Return LugX?.Loads
        End Get
    End Property

    ''' <summary>
    ''' Tries an ILug parent first and uses its selected lug; otherwise it falls back to the current
    ''' item of a ClsLug parent. This can be Nothing, which every clearance property below guards
    ''' against.
    ''' </summary>
    Public ReadOnly Property SelectedLug As ILugBase
        Get
            Dim LugX As ILug
            LugX = Parents.GetParent(Of ILug)(Me)
            If LugX IsNot Nothing Then Return LugX.SelectedLug

            Dim LugX2 As ClsLug = Parents.FindParent(Of ClsLug)(Me)
            Return LugX2?.SelectionLugTypes?.CurrentItem
        End Get
    End Property

    Private Function GetSideLoadReduction(Load As ClsPtLoad) As Units.Dimensionless
        ' Without a lug there is no bearing stress to split into components, so a fresh
        ' Dimensionless is returned.
        If SelectedLug Is Nothing Then Return New Units.Dimensionless()
        Dim BrgStress As New ClsBearingStress(SelectedLug, Load)
        ' The Fshr component is passed as the in-line load and Fw as the side load, so the lift
        ' angle is atan(Fw/Fshr).
        Return SideLoadReduction(BrgStress.Fshr.Pounds, BrgStress.Fw.Pounds)
    End Function

    ''' <summary>
    ''' Gives the percentage reduction for one load case, which both RWLL and MaxResultant use.
    ''' </summary>
    Private Function ModelSideLoadReduction(Load As ClsPtLoad) As Double
        Dim SideLoadReduction As Double = GetSideLoadReduction(Load).Places3.Value
        'If Shackle_Model contains type "G-213/S-213", or "G-215/S-215", then the shackle can not handle any sideload, so SideLoadReduction factor is forced to 100 percent
        If Shackle_Model.In({"G-213/S-213", "G-215/S-215"}) And SideLoadReduction > 0 Then SideLoadReduction = 100
        ' A value of 100 makes the factor (1 - 100/100) zero, so the reduced limit for that case
        ' becomes zero.
        Return SideLoadReduction
    End Function

    ''' <summary>
    ''' The Maximum Resultant Load acting on teh shackle.  The resultant is calculated for each load case, and then compared to the capacity of the shackle considering any side load reduction that may be applicable.  The resultant which produces the highest ratio of (Max Resultant Load / Reduced Working Load Limit) is the resultant force that is displayed.
    ''' </summary>
    ''' <returns></returns>
    Public Property MaxResultant As New Units.Force(Me, "MRL", "Max Resultant Load", "The Maximum Resultant Load acting on teh shackle.  The resultant is calculated for each load case, and then compared to the capacity of the shackle considering any side load reduction that may be applicable.  The resultant which produces the highest ratio of (Max Resultant Load / Reduced Working Load Limit) is the resultant force that is displayed.") With {
        .SetEnable = Function(x As ClsShackle) False,
        .SetVisibility = Function(x As ClsShackle) Not x.Manual,
        .BaseOverrideGet = Function(x As ClsShackle)
                               ' The two lists are filled in step, one entry per load case, so an
                               ' index into Ratio also selects the matching resultant.
                               Dim ResultantLoadPounds As New List(Of Double)
                               Dim Ratio As New List(Of Double)
                               If x.Loads.HasItems Then
                                   For Each Ld In x.Loads
                                       ResultantLoadPounds.Add(Ld.Fres.Pounds)
                                       Dim SideLoadReduction As Double = x.ModelSideLoadReduction(Ld)
                                       ' Recomputes the reduced limit for this case alone, rather
                                       ' than taking the minimum that RWLL reports.
                                       Dim RWLL As Double = x.FWLL.Pounds * (1 - SideLoadReduction / 100)
                                       Ratio.Add(ResultantLoadPounds.Last / RWLL)
                                   Next
                                   ' Returns the resultant of the case that uses the most
                                   ' capacity, not the largest resultant. For example, 10000 lb at
                                   ' 0 percent gives 10000/26448 = 0.378, and 8000 lb at 30
                                   ' percent gives 8000/18513.6 = 0.432, so 8000 lb is shown. On
                                   ' ties the first case wins.
                                   Return ResultantLoadPounds(Ratio.IndexOf(Ratio.Maximum))
                               Else
                                   Return 0
                               End If
                           End Function}

#End Region

#Region "Shackle Pin Clearance"

    Private _DpinValue As Double

    Public Property DpinValue As Double
        Get
            ' In catalogue mode every read overwrites the field with the catalogue pin size. After
            ' switching to Manual, the field therefore starts from the last catalogue pin until
            ' the user edits it.
            If Not Manual Then _DpinValue = ShackleSelected.PinSize
            Return _DpinValue
        End Get
        Set(value As Double)
            _DpinValue = value
        End Set
    End Property

    Const TT_PinDia As String = "The Shackle Pin Diameter, automatically determined based upon shackle selected. If the shackle is manually specified, then this pin diameter is manually entered by the user."

    ''' <summary>
    ''' Reads and writes go through DpinValue, and the entry is editable only in manual mode.
    ''' </summary>
    Public Property Dpin As New Units.Length(Me, Html.Subscript("D", "pin"), "Shackle Pin Diameter", TT_PinDia) With {
        .BaseOverride = NameOf(DpinValue),
        .SetEnable = Function(x As ClsShackle) CBool(x.Manual)}

    Public ReadOnly Property PinDiaText As String
        Get
            Return $"(Pin Dia = {Unit.Length.In_mm.SendStrToForm(DpinValue, True)})"
        End Get
    End Property

    Private ReadOnly Property DhText As String
        Get
            If SelectedLug Is Nothing Then Return ""
            Return $"(Hole Dia = {Unit.Length.In_mm.SendStrToForm(SelectedLug.Dh.Inches.Value, True)}) "
        End Get
    End Property

    ''' <summary>
    ''' Hole diameter minus pin diameter in inches. For example, a 1.25 in hole with a 1.0 in pin
    ''' gives 0.25 in, which lies between the default Dmin of 0.125 and Dmax of 6.
    ''' </summary>
    Private ReadOnly Property ClearancePinDia As Double
        Get
            If SelectedLug Is Nothing Then Return 0
            Return SelectedLug.Dh.Inches - DpinValue
        End Get
    End Property

    Private ReadOnly Property ClearancePinDiaText As String
        Get
            If SelectedLug Is Nothing Then Return ""
            Return $"(Clearance = {Unit.Length.In_mm.SendStrToForm(ClearancePinDia, True)}) "
        End Get
    End Property

    ''' <summary>
    ''' Read-only in the form; the value always comes from the selected catalogue row.
    ''' </summary>
    Public Property JawWidth As New Units.Length(Me, Html.Subscript("J", "Width"), "Shackle Jaw Width", "The Shackle Jaw Width, automatically determined based upon shackle selected. The jaw width is the inside spacing of the shackle at the Pin Location.") With {
        .Description = "Shackle Jaw Width",
        .SetEnable = Function(x As ClsShackle) False,
        .SetVisibility = Function(x As ClsShackle) Not x.Manual,
        .BaseOverrideGet = Function(x As ClsShackle) x.ShackleSelected.JawWidth}

    Private ReadOnly Property TotalPlateThickness As Double
        Get
            ' Lug plate plus a cheek plate on each side, when present. For example T = 1.0 and Tc
            ' = 0.5 give 2.0 in, which the jaw width must clear by Jmin to Jmax.
            Return If(SelectedLug Is Nothing, 0, SelectedLug.T.Inches + 2 * If(SelectedLug.IsCheek, SelectedLug.CheekPlate.Tc.Inches, 0))
        End Get
    End Property

    Private ReadOnly Property TotalPlateThicknessText As String
        Get
            If SelectedLug Is Nothing Then Return ""
            Return $"(Total Plate Thickness = {Unit.Length.In_mm.SendStrToForm(TotalPlateThickness, True)}) "
        End Get
    End Property

    Private ReadOnly Property ClearanceJawWidthText As String
        Get
            If SelectedLug Is Nothing Then Return ""
            ' Jaw width minus total plate thickness; a negative result means the plates are wider
            ' than the jaw.
            Return $"(Clearance = {Length.From.Inches(JawWidth.Inches - TotalPlateThickness).DisplayUnit}) "
        End Get
    End Property

    Public ReadOnly Property ButtonDefaultValuesText As String
        Get
            Return "Reset Clearances"
        End Get
    End Property

    ''' <summary>
    ''' Excluded from the input echo, since it is an action and not a value.
    ''' </summary>
    Public Property DefaultValuesUI As UIButton =
        New UIButton(Me, NameOf(ButtonDefaultValuesText), "Default", "This button will reset the clearances values to their defaults") With {
            .Description = "Reset to use default clearances",
            .ClickMethod = AddressOf StandardClick,
            .SetVisibility = Function(x As ClsShackle) Not x.Manual,
            .ExcludedInputEcho = True}

    Protected Sub StandardClick()
        ' Only an explicit Yes resets the values; any other answer leaves them untouched.
        If ValretroBox.Show("Overwrite clearance values with default values?", "Overwrite Values?",, MessageBoxImage.None,, "Yes", "No") = MessageBoxResult.Yes Then
            ' Suppresses validation while the five values are reset, then validates once with all
            ' of them in place, so pair checks such as Dmin < Dmax see matching values.
            DisableValidation = True
            Defaults()
            DisableValidation = False
            Validate()
        End If
    End Sub

    ''' <summary>
    ''' Negative entries are raised to zero by the setter, and the same applies to Dmax, Jmin, Jmax
    ''' and Rmin.
    ''' </summary>
    Public Property Dmin As New Units.Length(Me, Html.Subscript("D", "min"), "Minimum Pin Clearance", "This Is the minimum clearance between the pin And hole. For example, If Dmin Is specified as 0.125 In [3 mm], then the hole must be at least 0.125 in [3 mm] larger than the pin diameter. We have this check because we want the pin to be easy to insert into hole. Refer to the key diagram for a graphical representation.", PublicConst.Sign.Positive) With {
        .SetVisibility = Function(x As ClsShackle) Not x.Manual,
        .BaseOverrideSet = Sub(x As ClsShackle, Value As Double) x.Dmin.NativeValue = Value.AtLeast(0)}

    Public ReadOnly Property ErrorDmin As String
        Get
            Return "The clearance " &
                ClearancePinDiaText &
                "between the shackle pin " &
                PinDiaText &
                " and hole " &
                DhText &
                $"is less than the minimum permissible clearance ({Dmin} = {Dmin.DisplayUnit}). " & vbCrLf &
                "Resolve by one or more of the following: " & vbCrLf &
                "1) Increase the hole diameter (Dh), " & vbCrLf &
                "2) Selecting a larger shackle, " & vbCrLf &
                "3) Decrease the shackle minimum clearance (Dmin)."
        End Get
    End Property

    Public Property Dmax As New Units.Length(Me, Html.Subscript("D", "max"), "Maximum Pin Clearance", "This Is the maximum clearance between the pin And hole. For example, If Dmax Is specified as 0.5 In [12 mm], then the hole must be no more than 0.5 in [12 mm] larger than the pin diameter. We have this check because we don't want the pin much smaller than the hole. Refer to the key diagram for a graphical representation.", PublicConst.Sign.Positive) With {
        .SetVisibility = Function(x As ClsShackle) Not x.Manual,
        .BaseOverrideSet = Sub(x As ClsShackle, Value As Double) x.Dmax.NativeValue = Value.AtLeast(0)}

    Public ReadOnly Property ErrorDmax As String
        Get
            Return "The clearance " &
                ClearancePinDiaText &
                "between the shackle pin " &
                PinDiaText &
                " and hole " &
                DhText &
                $"is greater than the maximum permissible clearance ({Dmax} = {Dmax.DisplayUnit}). " & vbCrLf &
                "Resolve by one or more of the following: " & vbCrLf &
                "1) Decrease the hole diameter (Dh), " & vbCrLf &
                "2) Selecting a smaller shackle, " & vbCrLf &
                "3) Increase the shackle maximum clearance (Dmax)."
        End Get
    End Property

    Public Property Jmin As New Units.Length(Me, Html.Subscript("J", "min"), "Minimum Thickness Clearance", "This Is the minimum clearance between the shackle jaw and Total thickness (Lug Thickness 'T' + 2 x Cheek Thickness 'Tc'). For example, if Jmin is specified as 0.5 In [12 mm], then the spacing of the shackle jaw must be at least 0.5 in [12 mm] larger than the Total Thickness. We have this check because we don't want the Shackle to be to tight to fit on lug. Refer to the key diagram for a graphical representation.", PublicConst.Sign.Positive) With {
        .SetVisibility = Function(x As ClsShackle) Not x.Manual,
        .BaseOverrideSet = Sub(x As ClsShackle, Value As Double) x.Jmin.NativeValue = Value.AtLeast(0)}

    Public ReadOnly Property ErrorJmin As String
        Get
            Return "The clearance " &
            ClearanceJawWidthText & "between shackle (Jaw Width = " & JawWidth.DisplayUnit.ToString & ") and total plate thickness " &
            TotalPlateThicknessText &
                $"is less than the minimum permissible clearance specified ({Jmin} = {Jmin.DisplayUnit}).  " & vbCrLf &
                "Resolve by one or more of the following:  " & vbCrLf &
                "1) decreasing Lug thickness (T), " & vbCrLf &
                "2) decrease cheek plate thickness, if applicable (Tc), " & vbCrLf &
                "3) Increase shackle size" &
                If(JawWidth.Inches > TotalPlateThickness, $", {vbCrLf}4) Decrease minimum clearance (Jmin)", "")
        End Get
    End Property

    ''' <summary>
    ''' The tooltip text includes the jaw clearance as it stands when the field is initialised, not
    ''' as it is when the tooltip is shown.
    ''' </summary>
    Public Property Jmax As New Units.Length(Me, Html.Subscript("J", "max"), "Max Thickness Clearance", $"This Is the maximum clearance {ClearanceJawWidthText}between the shackle jaw and Total thickness (Lug Thickness 'T' + 2 x Cheek Thickness 'Tc'). For example, if Jmax is specified as 1.0 In [25 mm], then the spacing of the shackle jaw can't be more than 1.0 in [25 mm] larger than the Total Thickness. We have this chack so that the shackle isn't too loose on lug. Refer to the key diagram for a graphical representation.", PublicConst.Sign.Positive) With {
        .SetVisibility = Function(x As ClsShackle) Not x.Manual,
        .BaseOverrideSet = Sub(x As ClsShackle, Value As Double) x.Jmax.NativeValue = Value.AtLeast(0)}

    Public ReadOnly Property ErrorJmax As String
        Get
            Return "The clearance between shackle (Jaw Width = " & JawWidth.DisplayUnit.ToString & ") and total plate thickness " & TotalPlateThicknessText & $" is more than the maximum permissible clearance specified ({Jmax} = {Jmax.DisplayUnit}).  " & vbCrLf &
                "Resolve by one ore more of the following: " & vbCrLf &
                "1) Increasing lug thickness (T), " & vbCrLf &
                "2) Increase cheek plate thickness, if applicable (Tc), " & vbCrLf &
                "3) Decrease Shackle Size, " & vbCrLf &
                "4) Increase the maximum shackle clearance (Jmax)."
        End Get
    End Property

    Public Property Rmin As New Units.Length(Me, Html.Subscript("R", "min"), "Minimum Radius Clearance", "This Is the maximum clearance between the shackle and Lug Radius. For example, if Rmin is specified as 1.0 In [25 mm], then the shackle must have at least 1.0 in [25 mm] of clearance between the shackle and radius.  Please keep in mind when specifying Rmin that a sling and/or cable must fit inside of this space, and so the Rmin specified must account for the Diameter of the sling or lifting rope. We have this check so to make sure the sling/rope will fit, and that the shackle is free to rotate. Refer to the key diagram for a graphical representation.", PublicConst.Sign.Positive) With {
        .SetVisibility = Function(x As ClsShackle) Not x.Manual,
        .BaseOverrideSet = Sub(x As ClsShackle, Value As Double) x.Rmin.NativeValue = Value.AtLeast(0)}

#End Region

    Public ReadOnly Property Description As String
        Get
            ' Catalogue mode shows model, capacity and "Ton"; manual mode shows only the stored
            ' pin diameter.
            Return If(Not CBool(Manual), Shackle_Model & " " & Capacity & " Ton", $"Manual Pin Dia = {_DpinValue.ToString_Len}")
        End Get
    End Property

    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            ' The order here is the order of entries handed to Help, which builds its output from
            ' this same list.
            Return {Manual, Shackle_ModelUI, Shackle_CapacityUI, FWLL, RWLL, MaxResultant, Dpin, JawWidth, DefaultValuesUI, Dmin, Dmax, Jmin, Jmax, Rmin}
        End Get
    End Property

    Public Overrides Sub Validate()
        ' Re-entrancy guard: property notifications raised below can call Validate again, and
        ' those nested calls exit here.
        If DisableValidation Then Exit Sub
        DisableValidation = True
        ' All errors are cleared and then rebuilt, so a fixed input stops showing its old error.
        MyBase.ClearErrorsAll()

        With Me
            If Not .Manual Then
                ' Each pair of limits is checked from both sides, so the message is attached to
                ' both entries. The calls with extra False, True arguments carry the "typical
                ' value" advisories, unlike the strict ordering checks.
                Dmin.Inches.ValueMeets("<", Dmax.Inches, "Dmin Must be < Dmax")
                Dmin.Inches.ValueMeets(">=", 0.125, "Typically this value is 0.125 in [3 mm]", False, True)
                Dmin.Inches.ValueMeets("<=", Dmax.Inches - 0.25, "The difference between Dmax and Dmin should typically be >= 0.25 in [6 mm]", False, True)
                Dmax.Inches.ValueMeets(">", Dmin.Inches, "Dmax Must be > Dmin")
                Dmax.Inches.ValueMeets(">=", 0.5, "Typically this value is 0.5 in [12 mm]", False, True)
                Dmax.Inches.ValueMeets(">=", Dmin.Inches + 0.25, "The difference between Dmax and Dmin should typically be >= 0.25 in [6 mm]", False, True)

                Jmin.Inches.ValueMeets("<", Jmax.Inches, "Jmin Must be < Jmax")
                Jmin.Inches.ValueMeets(">=", 0.125, "Typically this value is 0.125 in [3 mm]", False, True)
                Jmin.Inches.ValueMeets("<=", Jmax.Inches - 0.5, "The difference between Jmax and Jmin should typically be >= 0.5 in [12 mm]", False, True)
                Jmax.Inches.ValueMeets(">", Jmin.Inches, "Jmax Must be > Jmin")
                Jmax.Inches.ValueMeets(">=", 1, "Typically this value is 1 in [25 mm]", False, True)
                Jmax.Inches.ValueMeets(">=", Jmin.Inches + 0.5, "The difference between Jmax and Jmin should typically be >= 0.5 in [12 mm]", False, True)

                Rmin.Inches.ValueMeets(">=", 1.0, "Typically this value is 1 in [25 mm] or larger.  Keep in mind that the rope or sling must have room to fit between the lug and shackle.", False, True)
                ' The limit check is skipped when there are no load cases, since MaxResultant is
                ' then zero.
                If Loads.HasItems Then RWLL.Kips.ValueMeets(">=", MaxResultant.Kips)
                ' RWLL is zero for these two models when side load is present, so this error
                ' shows in that case.
                If RWLL.IsZero AndAlso Shackle_Model.In({"G-213/S-213", "G-215/S-215"}) Then
                    MyBase.AddError(NameOf(Shackle_Model), $"The shackle selected can not handle any side load and since there is side load present then another shackle model must be selected. Please select any shackle model besides G-213/S-213 or G-215/S-215, since these models can not take side load.", Header)
                End If
            End If
            ' Refreshes are raised in manual mode too, so visibility changes after Manual is
            ' toggled.
            Manual.RaisePropertyChanged()
            RaisePropertyChanged(NameOf(Shackle_Model))
            RaisePropertyChanged(NameOf(ButtonDefaultValuesText))
            'This call notifies UI that visibility and other things may have changed, 
            IEntryHelper.RaisePropertyChangedAll(Me)

        End With
        ' Released only after all notifications, so validation triggered by them is ignored.
        DisableValidation = False
    End Sub

    ''' <summary>
    ''' Maps the angle between side and in-line load to a percentage reduction of the working limit.
    ''' </summary>
    Function SideLoadReduction(InLIne_Load As Double, Side_Load As Double) As Dimensionless
        'https://www.thecrosbygroup.com/catalog/technical/engineering/

        Dim LiftAngle As New Angular(Me, "Angle", "Lift Angle:  Atan(Side/Inline)") With {
            .BaseOverrideGet = Function(x) Math.Atan(Side_Load / InLIne_Load) * 180 / Math.PI}

        Dim SideLoadDim As New Dimensionless(Me, "Reduction", "Reduction Factor for Side Load (Crosby 2016 Catalog Section 17)")
        ' Each Case is an inclusive upper bound checked in order, so 16.7° falls in the 15 percent
        ' band and exactly 10° still gives 0. Any angle above 70° gives 50.
        Select Case LiftAngle
            Case <= 10
                SideLoadDim.Places3.Value = 0
            Case <= 20
                SideLoadDim.Places3.Value = 15
            Case <= 30
                SideLoadDim.Places3.Value = 25
            Case <= 45
                SideLoadDim.Places3.Value = 30
            Case <= 55
                SideLoadDim.Places3.Value = 40
            Case <= 70
                SideLoadDim.Places3.Value = 45
            Case Else
                SideLoadDim.Places3.Value = 50
        End Select
        Return SideLoadDim
    End Function
#Region "IO"

    ''' <summary>
    ''' Keys are the caller's prefix, then "LugShackle.", then the member name. For example, prefix
    ''' "A." stores Dmin under "A.LugShackle.Dmin", so renaming a member changes its key.
    ''' </summary>
    Public Overrides Sub FileIO(prefix As String)
        prefix &= "LugShackle."
        LineIO(prefix & NameOf(Shackle_Model), Shackle_Model)
        ' Uses the backing field, so loading neither runs Validate nor snaps the value to the
        ' capacity list.
        LineIO(prefix & NameOf(Capacity), _Capacity)
        ' Clearances are stored in inches whatever unit the form displays.
        Dmin.Inches.LineIO(prefix & NameOf(Dmin))
        Dmax.Inches.LineIO(prefix & NameOf(Dmax))
        Jmin.Inches.LineIO(prefix & NameOf(Jmin))
        Jmax.Inches.LineIO(prefix & NameOf(Jmax))
        Rmin.Inches.LineIO(prefix & NameOf(Rmin))
        Manual.All.LineIO(prefix & NameOf(Manual))
        ' The manual pin diameter is stored through its field, which in catalogue mode holds the
        ' last catalogue pin read.
        LineIO(prefix & NameOf(DpinValue), _DpinValue)
    End Sub

#End Region

#Region "Help"

    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0,
                 Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            ' Help is built from the UserInput entries, so its sections follow that list.
            Return HelpBuilders.HelpBuilder.Standard(UserInput, "", "", "", "", Nothing, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

#End Region

End Class

' Models a stack's diameter profile as a list of elevation and diameter entries ordered from the
' top down. Each entry's diameter applies from its elevation down to the next entry. ClsDiameter
' holds one entry and shows one stored value in feet (DiaBig) and in inches (DiaSmall). Setting a
' value validates the entry and then its parent. ClsDiameter_Collection seeds an entry at the
' riser height and passes its diameter type and thickness delegate to each inserted entry. It also
' builds cones between neighbouring entries whose diameters differ, and merges their elevations
' into the list used for analysis and lift sequences.
Imports ZalsaDex.ElevationHelper
Imports segmentInt

<Serializable>
Public Class ClsDiameter
    Inherits WPFNotificationsBaseRiser
    Implements IUserInput, IElevation

    Private _Elevation As Double

    ''' <summary> The Elevation for the top of the stack. </summary>
    Public Property Elevation() As Double Implements IElevation.Elevation
        Get
            ' When this is the first item, the getter overwrites the stored value with RiserHt.
            ' The top entry therefore follows the riser height whatever value a file read stored.
            If IsFirstItem Then _Elevation = RiserHt 'Resolves Issue in External file import
            Return _Elevation
        End Get
        Set(ByVal Value As Double)
            ' The value is stored before Validate runs, so validation checks the new elevation.
            _Elevation = Value
            Validate()
        End Set
    End Property
    ''' <summary>
    ''' Editing is disabled for the first item because its getter pins the value to RiserHt.
    ''' </summary>
    Public Property ElevationUI As UIEntry = New UIEntry(Me, NameOf([Elevation]), UITypes.DoubleU, Unit.Elevation.Flex3, "Elevation",
                              "Enter the elevation for the top of the diameter range.  The diameter is specified from the Top of the stack down to the bottom of the stack.  It is a cascading input, meaning that the diameter will be as specified on this level, until you go down to the next diameter specified.  For example, entering the diameter:  100 ft    3 ft   and then 50 ft     6 ft will indicate that the 3 ft diameter extends from 100 to 50, and then 6 ft diameter from 50 to the bottom of the stack.") With {
                              .SetEnable = Function(x As ClsDiameter) x.IsNotFirstItem}

    Public ReadOnly Property DiaTypeList() As List(Of String)
        Get
            Return New List(Of String) From {"OD", "ID"}
        End Get
    End Property

    Private _DiaType As String = "OD"

    ''' <summary> The Diameter Type for the stack. OD = Outer Diameter, ID = Inside Diameter </summary>
    Public Property DiaType As String
        Get
            ' InsertItem copies GlobalDiaType, which starts as Nothing, so a missing type falls
            ' back to OD here.
            If _DiaType Is Nothing Then _DiaType = "OD"
            Return _DiaType
        End Get
        Set(ByVal value As String)
            _DiaType = value
            RaisePropertyChanged(NameOf(DiaType))
        End Set
    End Property
    ''' <summary>
    ''' The drop-down is bound to DiaTypeList but is always disabled, so the type changes only
    ''' through code such as the collection's GlobalDiaType setter.
    ''' </summary>
    Public Property DiaTypeUI As UIDropDown = New UIDropDown(Me, NameOf(DiaType), $"Diameter{Environment.NewLine}Type",
                 $"The diameter type basis for the entry of diameter.{Environment.NewLine}OD = Outer Diameter{Environment.NewLine}ID = Inside Diameter") With {
                 .BindItemSource = NameOf(DiaTypeList),
                 .SetEnable = Function(x As ClsDiameter) False}

    ''' <summary>
    ''' The diameter is stored in feet. DiaSmall and DiaBig are two unit views of this one field.
    ''' </summary>
    Private _Diameter As Double

    ''' <summary> Diameter of the Stack </summary>
    Public Property Diameter() As Double
        Get
            Return _Diameter
        End Get
        Set(ByVal Value As Double)
            _Diameter = Value
            Validate()
        End Set
    End Property

    ''' <summary>
    ''' DiaSmall and DiaBig share the backing field, so all views are notified together to keep
    ''' bound fields consistent after internal changes.
    ''' </summary>
    Public Sub UpdateRaiseProperties()
        Me.RaisePropertyChanged("Elevation")
        Me.RaisePropertyChanged("DiaSmall")
        Me.RaisePropertyChanged("DiaBig")
        Me.RaisePropertyChanged("DiaType")
    End Sub

    Public Property DiaSmall As Double
        Get
            ' Converts feet to inches, so a stored 2.5 ft reads as 30 in.
            Return Diameter * 12
        End Get
        Set(ByVal value As Double)
            ' Writes the backing field directly in feet, so entering 30 in stores 2.5.
            _Diameter = value / 12
            Validate()
        End Set
    End Property
    Public Property DiaSmallUI As UIEntry = New UIEntry(Me, NameOf(DiaSmall), UITypes.DoubleU, Unit.Length.In_mm, "Diameter",
                              "Enter the diameter of the stack, refer to the Diameter Type field to determine if the Diameter is Outer Diameter or Inside Diameter.")

    Public Property DiaBig As Double
        Get
            Return Diameter
        End Get
        Set(ByVal value As Double)
            ' Both values are truncated to five decimals before comparing. For example, a stored
            ' 2.5000004 and an incoming 2.5000001 both become 2.5, so the set is skipped and no
            ' validation runs.
            If Int(_Diameter * 100000) / 100000 = Int(value * 100000) / 100000 Then Exit Property 'Resolves round off in unit switching
            _Diameter = value
            Validate()
        End Set
    End Property
    Public Property DiaBigUI As UIEntry = New UIEntry(Me, NameOf(DiaBig), UITypes.DoubleU, Unit.Length.Ft_m_5places, "Diameter",
                            "Enter the diameter of the stack, refer to the diameter type field to determine if it is Outer Diameter or Inside Diameter.")

    ''' <summary> List of User Input for help and printing </summary>
    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            ' The array order sets the order of the entries in help and printed output.
            Return New IEntry() {ElevationUI, DiaTypeUI, DiaSmallUI, DiaBigUI}
        End Get
    End Property

    ''' <summary> Help Property for the Specific Class </summary>
    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Return HelpBuilder.Standard(UserInput, "Diameter", "Diameter", "", "Diameter", Nothing, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

    ''' <summary>
    ''' Assigned by the collection's InsertItem and used by ValidateMicro to get the wall thickness
    ''' at this entry's elevation.
    ''' </summary>
    Public Property FindThickness As RiserDims.ClsRiserDims.FindThicknessDelegate

    ''' <summary>
    ''' Runs the entry's own checks: a positive diameter, a minimum size, a valid elevation and
    ''' clearance for wall thickness. It then checks the parent's first and last pairs for a cone at
    ''' either end. Finally it refreshes the bound properties.
    ''' </summary>
    Public Sub ValidateMicro()
        If Not Me.Riser?.Include Then Exit Sub
        ClearErrorsAll()
        Header = $"{Me.Riser?.RiserType} Diameter"
        Dim _MinimumDiameter As Double = 2.375
        ValueMeets(NameOf(DiaBig), DiaBig, ">", 0, Unit.Length.Ft_m_3places, Header, "", True, False, 0.01)
        ' The 2.375 in minimum is checked in feet by dividing by 12 (about 0.1979 ft), matching
        ' the DiaBig units.
        ValueMeets(NameOf(DiaBig), DiaBig, ">=", _MinimumDiameter / 12, Unit.Length.Ft_m_3places, Header, "", False, True, 0.01)
        ValueMeets(NameOf(DiaSmall), DiaSmall, ">", 0, Unit.Length.In_mm, Header, "", True, False, 0.01)
        ValueMeets(NameOf(DiaSmall), DiaSmall, ">=", _MinimumDiameter, Unit.Length.In_mm, Header, "", False, True, 0.01)
        ValidateElevation(NameOf(Elevation), Elevation, Header)
        If FindThickness IsNot Nothing Then
            ' The thickness is read in inches at this entry's elevation. Both diameter views must
            ' exceed twice it: with 0.25 in, DiaSmall must be over 0.5 in and DiaBig over 0.0417
            ' ft.
            Dim _Thk = FindThickness.Invoke(Elevation, False, 0).Inches.Value
            ValueMeets(NameOf(DiaBig), DiaBig, ">", 2 * _Thk / 12, Unit.Length.Ft_m_3places, Header, "Too small for Thickness", False, False, 0.01)
            ValueMeets(NameOf(DiaSmall), DiaSmall, ">", 2 * _Thk, Unit.Length.In_mm, Header, "Too small for Thickness", False, False, 0.01)
        End If
        Dim _Parent = Parents.GetParent(Of ClsDiameter_Collection)(Me)
        If _Parent IsNot Nothing AndAlso _Parent.Count >= 2 Then
            ' If the first two entries differ in diameter by more than 0.001, a cone would start
            ' right at the top. The error goes on the entry whose elevation equals the second
            ' entry's.
            If Not _Parent.Item(0).Diameter.IsMatch(_Parent.Item(1).Diameter, 0.001) AndAlso _Parent.Item(1).Elevation = Me.Elevation Then
                Me.AddError(NameOf(Elevation), $"The software will not allow you to enter a cone at the top or bottom of the stack.  Although you may have this situation in reality, for modelling purposes please insert a small straight section of cylinder to avoid this error", Header)
            End If
            ' If the last entry sits at elevation 0 and its diameter differs from the entry above,
            ' a cone would reach the bottom. The error goes on the entry sharing that last
            ' elevation.
            If _Parent.Item(_Parent.Count - 1).Elevation = 0 AndAlso
            _Parent.Item(_Parent.Count - 2).Diameter <> _Parent.Item(_Parent.Count - 1).Diameter AndAlso
            _Parent.Item(_Parent.Count - 1).Elevation = Me.Elevation Then
                AddError(NameOf(Elevation), $"The software will not allow you to enter a cone at the top or bottom of the stack.  Although you may have this situation in reality, for modelling purposes please insert a small straight section of cylinder to avoid this error", Header)
            End If
        End If
        UpdateRaiseProperties()
    End Sub

    ''' <summary>
    ''' Errors are cleared before the guard. DisableValidation is held true while the entry and its
    ''' parent validate, so any Validate reached in the meantime returns early.
    ''' </summary>
    Public Overrides Sub Validate()
        ClearErrorsAll()
        If DisableValidation Then Exit Sub
        If Not Me.Riser?.Include Then Exit Sub
        DisableValidation = True
        ValidateMicro()
        ValidateParent()
        DisableValidation = False
    End Sub

    Public Sub New()
        DisableValidation = False
    End Sub
    ''' <summary>
    ''' Parent is assigned before the properties, so the validation triggered by their setters runs
    ''' with the parent in place.
    ''' </summary>
    Public Sub New(_Elevation As Double, _Diameter As Double, _Parent As Object)
        Me.Parent = _Parent
        Elevation = _Elevation
        Diameter = _Diameter
        DiaType = "OD"
        DisableValidation = False
    End Sub

    ''' <summary>
    ''' Only elevation and diameter are saved, through the backing fields, so reading skips the
    ''' setters' validation. DiaType is not saved here.
    ''' </summary>
    Public Overrides Sub FileIO(prefix As String)
        LineIO(prefix & "Elev", _Elevation, 0)
        LineIO(prefix & "Dia", _Diameter, 0)
    End Sub

    ''' <summary>
    ''' Returns the outer diameter in feet. For an ID entry it adds two wall thicknesses at this
    ''' elevation: ID 3 ft with 0.25 in (0.0208 ft) walls gives about 3.0417 ft.
    ''' </summary>
    Public Function OD() As Double
        If DiaType = "OD" Then
            Return Diameter
        Else
            Return Diameter + 2 * Riser.Dims.FindThk(Elevation, False, 0).Feet
        End If
    End Function

End Class

''' <summary> The Stack's Diameter Ranges </summary>
<Serializable>
Public Class ClsDiameter_Collection
    Inherits WPFNotificationsCollectionBaseRiser(Of ClsDiameter)
    Implements IUserInputs

    ''' <summary> Allows the Validation process to change the Entry UI to Small Number (in) when they select mm(mm) or Small Number(mm)</summary>
    Public Property DiaUnitsSmall As Boolean

    ''' <summary>
    ''' The setter pushes the type into each current entry, and InsertItem copies it into later
    ''' ones.
    ''' </summary>
    Private _GlobalDiaType As String

    ''' <summary> Diameter Type for the Stack OD = Outer Diamater, ID = Inside Diaimeter </summary>
    Public Property GlobalDiaType As String
        Get
            Return _GlobalDiaType
        End Get
        Set
            _GlobalDiaType = Value
            For Each _Diameter In Me
                _Diameter.DiaType = Value
            Next
        End Set
    End Property

    Public Property FindThickness As RiserDims.ClsRiserDims.FindThicknessDelegate

#Region "Scenarios and Helper Functions"

    ''' <summary>
    ''' The cone collection gets this collection as its parent before Defaults adds the first entry.
    ''' </summary>
    Public Sub New()
        Dim Cones As New ClsCone_Collection

        Cones.Parent = Me
        Me.Cones = Cones
        Defaults()
    End Sub

    Public Sub New(_Parent As Object) 'Used To generate Help
        Dim Cones As New ClsCone_Collection

        Cones.Parent = Me
        Me.Cones = Cones
        Me.Parent = _Parent
        Defaults()
    End Sub

    ''' <summary>
    ''' Seeds one entry at RiserHt with diameter 0. On the main stack it also subscribes to global
    ''' height changes, so the list revalidates when the height changes.
    ''' </summary>
    Private Sub Defaults()
        Add(RiserHt, 0)
        If IsMainStack() Then
            AddHandler ElevationHelper.GlobalStackHeightChanged, Sub() Validate()
        End If
        DisableValidation = False
        Header = "Diameters"
        OneItemRequired = True
    End Sub

    Public Overloads Sub Add(ByVal Elevation As Double, ByVal Diameter As Double)
        Add(New ClsDiameter(Elevation, Diameter, Me))
    End Sub
    Protected Overrides Sub InsertItem(index As Integer, item As ClsDiameter)
        'Adjust the New Diameter Range when it is not the first item (only occurs for non -user inputs from FilalIO imports, Fittings, etc.)
        'Warning: this seems like the wrong design.  A better approach may be to find the Item that needs to be cloned, and then Insert it
        If Me.Count > 0 AndAlso (item.Elevation.IsMatch(0, 0.01) And item.Diameter.IsMatch(0, 0.01)) Then
            'This condision was encountered for ConcretePiedestals.AddCone when the TopDiameter was entered as zero (top of cylinder) and there was a second Diameter Required Item being appended for Dispose and Bot Diameters
            item = Me.Items.Last.Clone
            ' The clone keeps the last entry's diameter but moves to elevation 0, so it marks the
            ' stack bottom at that diameter.
            item.Elevation = 0
        End If

        'When a New item is entered (User Input or internal) the first Elevation is automatically set to the riser top Elevation
        If index = 0 Then item.Elevation = RiserHt

        ' Every inserted entry takes the collection's type and thickness delegate, overriding
        ' whatever the item carried.
        item.DiaType = GlobalDiaType
        item.FindThickness = FindThickness

        MyBase.InsertItem(index, item)

    End Sub
#End Region
    ''' <summary>Subassignment of cones</summary>
    Public Property Cones() As ClsCone_Collection

    ''' <summary> Number of Elements per cone - takes into account the ConeElemOverride </summary>
    Public ReadOnly Property ConeNumElems() As Integer
        Get
            'Number of Elements per Cone
            Dim myRiserDims = Parents.GetParent(Of RiserDims.ClsRiserDims)(Me)
            ' CBool of a missing parent's Nothing is False, giving the default of 3. A manual
            ' count of zero or less is written back as 3 before being returned.
            If CBool(myRiserDims?.ConeElemOverride) Then
                If myRiserDims.ConeNumElemsManual <= 0 Then myRiserDims.ConeNumElemsManual = 3
                Return myRiserDims.ConeNumElemsManual
            Else
                Return 3
            End If
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds Cones from scratch. Each neighbouring pair whose diameters differ by more than 0.1,
    ''' with a positive lower diameter, becomes a cone from the upper to the lower elevation. For
    ''' example, entries (100, 3) and (50, 6) give a cone from 100 to 50 tapering from 3 to 6.
    ''' </summary>
    Private Sub Setup_Cones(RiserStiffRings As RiserStiffeningRingCol)

        'Create New Cones based on the Diameter changes
        Cones.Clear()
        If Me.Count <= 1 Then Exit Sub 'no cones for a single entry

        For i = 0 To Me.Count - 2
            Dim _Dia_Top As Double = Item(i).Diameter
            Dim _Dia_Bot As Double = Item(i + 1).Diameter
            Dim _Elev_Top As Double = Item(i).Elevation
            Dim _Elev_Bot As Double = Item(i + 1).Elevation

            If System.Math.Abs(_Dia_Top - _Dia_Bot) > 0.1 And _Dia_Bot > 0 Then
                Dim _myCone As New ClsCone With {
                    .Parent = Cones
                }
                With _myCone
                    .Elev_Top = _Elev_Top
                    .Elev_Bot = _Elev_Bot
                    .Dia_Top = _Dia_Top
                    .Dia_Bot = _Dia_Bot
                    .Thk = CDbl(FindThk(.Elev_Top, False, 0))
                    ' A ring within 0.5 of a cone end is recorded by index. When several rings
                    ' match, the last one in the list wins.
                    For r = 0 To RiserStiffRings.Count - 1
                        Dim _Elev = RiserStiffRings(r).Elevation
                        If Math.Abs(_Elev - .Elev_Top) <= 0.5 Then .Stiff_Top = r
                        If Math.Abs(_Elev - .Elev_Bot) <= 0.5 Then .Stiff_Bot = r
                    Next
                    Cones.Add(_myCone)
                End With
            End If
        Next

    End Sub

    ''' <summary>
    ''' After a read that left the list empty, one entry is added at the riser height (or 0) with
    ''' diameter 0, so the collection is never left empty.
    ''' </summary>
    Public Sub FileIO(ByVal prefix As String)
        FileIOExtractionRangeSingle(Me)
        FileIOCollection(Me, prefix & "Dia_", "Count", "_", 0)
        If ReadOrWrite = "READ" AndAlso Me.Count = 0 Then Me.Add(New ClsDiameter(If(Riser?.Ht, 0), 0, Me))
    End Sub

    ''' <summary>
    ''' The pipe's outer diameter in inches is converted to feet.
    ''' </summary>
    Public Overloads Sub InsertPipe(PipeData As ClsPipeData)
        'Code needs to insert the Pipe item as it runs down the length and intersects the other conditions
        Dim _Dia = New ClsDiameter(PipeData.Elev.Flex3, PipeData.ActualOuterDia / 12, Me)
        If Me.Count <= 1 Then
            Me.Add(_Dia)
        Else
            For i = 0 To Me.Count - 2
                Dim Dia1 = Me.Items(i)
                Dim Dia2 = Me.Items(i + 1)
                ' The entry is inserted after the first pair that brackets its elevation. With
                ' entries at 100, 50 and 0, a pipe at 70 goes in at index 1. Exit For stops the
                ' loop once the count has changed.
                If _Dia.Elevation <= Dia1.Elevation And _Dia.Elevation >= Dia2.Elevation Then Me.Insert(i + 1, _Dia) : Exit For
                ' When no pair bracketed the elevation by the last pair, the entry is appended at
                ' the end.
                If i = Me.Count - 2 Then Me.Add(_Dia)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Collects the non-negative entry elevations. For Analysis and Lift sequences it first
    ''' rebuilds the cones and adds their elevations. When the bottom entry at 0 differs in diameter
    ''' by more than 0.01 from the one above, it adds 0.05, giving an extra point just above the
    ''' base.
    ''' </summary>
    Public Function List_Elev(SequenceType As String) As List(Of Double)
        Dim _List = Me.Where(Function(diameter As ClsDiameter) diameter.Elevation >= 0).Select(Function(diameter As ClsDiameter) diameter.Elevation).ToList
        If SequenceType.In("Analysis", "Lift") Then
            Setup_Cones(Riser.RiserStiffRings)
            _List.AddRange(Cones.List_Elev(Me))
        End If
        If Me.Count > 1 AndAlso Me.Last.Elevation.IsZero(0.0001) Then
            Dim _ThisDia = Me.Last.Diameter
            Dim _BotDia = Me.Item(Me.Count - 2).Diameter
            If _ThisDia.IsNotEqual(_BotDia, 0.01) Then
                _List.Add(0.05)
            End If
        End If

        Return _List

    End Function

    ''' <summary>
    ''' Refreshes the bindings of every entry, for example after a unit switch.
    ''' </summary>
    Public Sub UpdateProperties()
        For Each diameter In Me
            diameter.UpdateRaiseProperties()
        Next
    End Sub

    ''' <summary>
    ''' Skips an empty list or an excluded riser. It then checks that elevations descend and
    ''' refreshes the save state before the parent validates.
    ''' </summary>
    Public Overrides Sub Validate()
        If Me.Count = 0 OrElse Not Me.Riser?.Include Then Exit Sub

        ClearErrorsAll()
        ClearSubCollectionErrorsAll()
        If Me.Count = 0 Then AddError("Min", "At lease One Elevation required", "")

        ValidateElevationsDescending(Me, NameOf(ClsDiameter.Elevation))
        Me.RaisePropertyChanged(NameOf(SaveEnabled))
        Me.RaisePropertyChanged(NameOf(SaveToolTips))
        ValidateParent()
    End Sub

    ''' <summary>
    ''' Each formatted diameter is followed by a space and, except for the last entry, a comma.
    ''' </summary>
    Function DiameterList() As String
        Return Me.Aggregate("", Function(current, diameter) current & $"{Unit.Elevation.Flex3.SendStrToForm(diameter.Diameter, True, False)} {If(Me.IndexOf(diameter) < Me.Count - 1, ",", "")}")
    End Function

End Class

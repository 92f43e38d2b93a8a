' Holds user-entered wind pressures by elevation and turns them into member wind loads for a stack
' FEA model. ClsWind_Manual_Collection does the work: it echoes the entries, looks up pressures at
' element elevations, fills WindLoads and WindPress, and converts the reference pressure at 33 ft
' into an equivalent ASCE 7-05 basis. ClsWind_ManualNew is the user-input wrapper. It exposes a
' title and an editor button, and forwards each wind-standard member to its WindManualList, so all
' shared state lives in the collection. Calc_Wind_Press must run before WindLoadsOutput, because
' it is what fills WindLoads.
Imports System.Windows
Imports ZalsaDex.Enumerations
Imports ZalsaDex.General
Imports ZalsaDex.Html
Imports ZalsaDex.Reports
Imports ZalsaDex.Reports.Add
Imports ZalsaDex.Tables

''' <summary>
''' Contains a collection of manual wind pressures.  This is the PARENT class.
''' </summary>
''' <remarks>This method does not have a Child object.  The ClsWind_ManualNew class is designed to support it's
''' input on a stack analysis whereas the ClsWind_Manual_Collection class is designed to simply contain a collection of
''' pressures.  We could not make it a child because we store it in the database and ClsWind_ManualNew is derived from
''' WPFNotificationsBase which is not serializable</remarks>
<Serializable()>
Public Class ClsWind_Manual_Collection
    Inherits WPFNotificationsCollectionBase(Of ClsWind_Manual)
    Implements IUserInputs
    Implements IStackWindStandard
    Implements IDisposable

    ''' <summary>
    ''' Lookup tables loaded from the Wind resource in the constructor. The three Description
    ''' properties read the Codes row keyed by Code_Wind from it.
    ''' </summary>
    Private XMLData As XMLReadMultipleFiles

#Region "Properties"

    ''' <inheritdoc cref="Mathcad_Anchor_Loads.Riser"/>
    <Parents.NoParent>
    <Validation.NoGlobalValidate>
    <Extensions.NoClone>
    Public Property Riser As ClsRiser
        Get
            'Backing value, then my parent, then the global stack
            Return Extensions.FirstValid(Of ClsRiser)({_Riser, Parents.FindParent(Of ClsRiser)(Me), GlobalValretroStack.StackSys?.Riser})
        End Get
        Set(value As ClsRiser)
            _Riser = value
        End Set
    End Property
    ''' <summary>
    ''' Backing value only. When it is Nothing, the Riser getter falls back to the parent ClsRiser
    ''' and then to the global stack's riser, and returns the first valid one.
    ''' </summary>
    Private _Riser As ClsRiser

    ''' <inheritdoc cref="Mathcad_Anchor_Loads.CodeDesc"/>
    Public Property CodeDesc As String Implements IStackWindStandardBase.CodeDesc

    ''' <inheritdoc cref="Mathcad_Anchor_Loads.Code_Wind"/>
    <Extensions.NoClone>
    Public Property Code_Wind As String Implements IStackWindStandardBase.Code_Wind

    ''' <summary>
    ''' FEA Model and load cases
    ''' </summary>
    Public Property FEA As New ClsRisFEA Implements IStackWindStandardBase.FEA
    ''' <inheritdoc cref="ClsStackWindStandard.WindLoads"/>
    Public Property WindLoads As New ClsMembJointLoad_Collection Implements IStackWindStandardBase.WindLoads
    ''' <inheritdoc cref="ClsStackWindStandard.WindLoadsStatic"/>
    Public Property WindLoadsStatic As ClsMembJointLoad_Collection Implements IStackWindStandardBase.WindLoadsStatic

    ''' <inheritdoc cref="Mathcad_Anchor_Loads.DampCriteria"/>
    Public ReadOnly Property DampCriteria As ClsDamp_Criteria
        Get
            ' The null-conditional gives Nothing when no global stack system exists, rather than
            ' throwing.
            Return GlobalValretroStack.StackSys?.DampCriteria
        End Get
    End Property
    ''' <inheritdoc cref="Mathcad_Anchor_Loads.List_qz"/>
    Public Property WindPress As New List(Of [Object]) Implements IStackWindStandardBase.WindPress
    ''' <inheritdoc cref="Mathcad_Anchor_Loads.List_qz"/>
    Public Property List_qz As New List(Of [Object]) Implements IStackWindStandardBase.List_qz

    ''' <inheritdoc cref="Mathcad_Anchor_Loads.DynMode"/>
    Public Property DynMode As New ClsDynMode Implements IStackWindStandardBase.DynMode

#End Region 'Properties
#Region "Constructors"

    ''' <summary>
    ''' Every new collection, including the one Clone builds, starts with exactly one default entry
    ''' and a Code_Wind of "Code_Wind_Manual".
    ''' </summary>
    Public Sub New()
        ' Starts with no loads, so WindLoadsOutput has nothing to show until Calc_Wind_Press runs.
        WindLoads.Clear()
        ' Seeds one default pressure row. Get_Wind_Press and Basis read Me(Count - 1), so they
        ' rely on at least one entry existing.
        Add(New ClsWind_Manual())

        ' The table loaded here must contain a Codes row matching the Code_Wind set below, or the
        ' Description properties have no row to read.
        XMLData = New XMLReadMultipleFiles
        XMLData.AddDatatables(My.Resources.Wind, "Wind", Nothing, 0)

        Code_Wind = "Code_Wind_Manual"

        ' Re-runs Validate whenever the global stack height changes, so item 0 and the
        ' descending-elevation check follow the new height.
        AddHandler ElevationHelper.GlobalStackHeightChanged, AddressOf Validate

        OneItemRequired = True
    End Sub

#End Region 'Constructors
#Region "Methods"

#Region "Methods - IDeepCloneable"

    ''' <inheritdoc cref="Templates.Cloning.IDeepCloneable.Clone"/>
    Public Overloads Function Clone() As ClsWind_Manual_Collection
        ' Deep-copies the wind-standard properties. The null-conditionals leave any Nothing source
        ' member as Nothing in the copy.
        Dim System As New ClsWind_Manual_Collection With {
            .Code_Wind = Code_Wind,
            .CodeDesc = CodeDesc,
            .FEA = FEA?.Clone,
            .WindLoads = WindLoads?.Clone,
            .WindLoadsStatic = WindLoadsStatic?.Clone,
            .WindPress = WindPress?.Clone,
            .List_qz = List_qz?.Clone,
            .DynMode = DynMode?.Clone
        }

        ' The constructor already added a default entry. Clearing it first keeps the clone's rows
        ' identical to the source instead of one row longer.
        System.Clear()
        For Each entry In Me
            System.Add(entry.Clone)
        Next

        ' Passes the finished copy through Extensions.With before returning it.
        Return Extensions.[With](System)
    End Function

#End Region 'Methods - IDeepCloneable

#Region "Methods - Codes"

    ''' <inheritdoc cref="Mathcad_Anchor_Loads.DescriptionShort"/>
    Public ReadOnly Property DescriptionShort As String Implements IStackWindStandardBase.DescriptionShort
        Get
            Dim Row As DataRow
            ' Looks up the Codes row keyed by Code_Wind, so the description follows whatever
            ' Code_Wind currently holds.
            Row = XMLData.GetRow("Wind", "Codes", Code_Wind)
            Return Row.Item("Short_Description").ToString
        End Get
    End Property
    ''' <inheritdoc cref="Mathcad_Anchor_Loads.DescriptionLong"/>
    Public ReadOnly Property DescriptionLong As String Implements IStackWindStandardBase.DescriptionLong
        Get
            Dim Row As DataRow
            Row = XMLData.GetRow("Wind", "Codes", Code_Wind)
            Return Row.Item("Long_Description").ToString
        End Get
    End Property
    ''' <inheritdoc cref="Mathcad_Anchor_Loads.DescriptionBasis"/>
    Public ReadOnly Property DescriptionBasis As String Implements IStackWindStandardBase.DescriptionBasis
        Get
            Dim Row As DataRow
            Row = XMLData.GetRow("Wind", "Codes", Code_Wind)
            Return Row.Item("Basis").ToString
        End Get
    End Property

#End Region 'Methods - Codes
#Region "Methods - Inputs"

    ''' <inheritdoc cref="Mathcad_Anchor_Loads.InputEcho"/>
    Public ReadOnly Property InputEcho As ClsOutput_Collection Implements IStackWindStandardBase.InputEcho
        Get

            ' Echoes the entered rows in collection order. With no entries it prints only the
            ' criteria line and a notice.
            Dim Out As New ClsOutput_Collection
            With Out

                .AddLine("Wind Criteria:  " & DescriptionLong, PublicConst.ColorHdr, ,, HTMLFontStyle.Regular)

                If Count > 0 Then
                    'Elev-Press
                    Dim ElevsList As New List(Of Double)
                    Dim WindList As New List(Of Double)
                    For Each item As ClsWind_Manual In Me
                        ElevsList.Add(item.Elevation)
                        WindList.Add(item.Pressure)
                    Next

                    ' Elevation and pressure columns are built from parallel lists, so row n of
                    ' each list comes from the same ClsWind_Manual entry.
                    Dim Table As New ClsTableData(Me)
                    Table.Cols.AddDouble("Elev", "", PublicUnits.Unit.Elevation.Places3, ElevsList)
                    Table.Cols.AddDouble("Press", "", PublicUnits.Unit.WindPress.Psf_KPa, WindList)
                    Table.Notes.AddLine("This data was manually entered by the user.")

                    Out.Add(Table.Output())

                    Table = Nothing
                Else
                    .AddLine("No wind pressures have been entered")
                End If

            End With

            Return Out

        End Get
    End Property

    ''' <inheritdoc cref="Mathcad_Anchor_Loads.UserInput"/>
    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput

#End Region 'Methods - Inputs
#Region "Methods - Help"

    ''' <inheritdoc cref="Mathcad_Anchor_Loads.Help(Integer, HorizontalAlignment)"/>
    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Return Nothing
        End Get
    End Property

#End Region 'Methods - Help
#Region "Methods - IStackWindStandard"

    ''' <summary>
    ''' Reads and writes go through FEA.RisElems, so this property carries no state of its own.
    ''' </summary>
    Public Property RisElems As ClsRisElem_Collection Implements IStackWindStandardBase.RisElems
        Get
            ' When there is no FEA or element list, a new empty collection is returned. Changes
            ' made to that returned collection are not stored anywhere.
            If FEA Is Nothing OrElse FEA.RisElems Is Nothing Then Return New ClsRisElem_Collection
            Return FEA.RisElems
        End Get
        Set(value As ClsRisElem_Collection)
            ' A value assigned while FEA or FEA.RisElems is Nothing is dropped.
            If FEA Is Nothing OrElse FEA.RisElems Is Nothing Then Exit Property
            FEA.RisElems = value
        End Set
    End Property

#End Region 'Methods - IStackWindStandard
#Region "Methods - Misc"

    ''' <inheritdoc cref="IUserInputs.Validate"/>
    Public Overrides Sub Validate()
        ' Updates the first entry from the stack height before checking order, so a height change
        ' is checked against the new top value.
        ElevationFinder.UpdateStackHtOnItem0(Me)
        ' The descending order checked here is what Get_Wind_Press relies on when it treats
        ' consecutive entries as top and bottom of a band.
        ElevationHelper.ValidateElevationsDescending(Me, "Elevation")
        ' Lets bound UI refresh its save state after validation.
        RaisePropertyChanged("SaveEnabled")
        RaisePropertyChanged("SaveToolTips")
    End Sub

    ''' <inheritdoc cref="Templates.IBasic.FileIO(String)"/>
    Public Sub FileIO(ByVal prefix As String) Implements IStackWindStandard.FileIO
        ' Runs ExtractionPrep first, then reads or writes the rows under the key prefix &
        ' "MANUAL.", with "NUM" passed as the count name.
        Call ExtractionPrep()

        ValretroFileIO.FileIOCollection(Me, prefix & "MANUAL.", "NUM", ".")

    End Sub

    ''' <inheritdoc cref="Mathcad_Anchor_Loads.ShapeFactorCylinder"/>
    Public Function ShapeFactorCylinder(OD_ft As Double, Optional OverallHt_ft As Double = 0.0, Optional WindElev_ft As Double = 0.0) As Parameter Implements IStackWindStandardBase.ShapeFactorCylinder
        ' OD is converted from feet to inches before the comparison. For OD_ft = 2, 24 in >= 6.625
        ' gives 0.7. For OD_ft = 0.5, 6 in gives 1.2. OverallHt_ft and WindElev_ft do not affect
        ' the result.
        Dim Shape_factor As Double = If(OD_ft * 12 >= 6.625, 0.7, 1.2)
        Return New Parameter(Html.Subscript("C", "f"), "Shape Factor on Cylinder", Shape_factor, PublicUnits.Unit.None.Places3, "ENGLISH")
    End Function

    ''' <inheritdoc cref="Mathcad_Anchor_Loads.Calc_Wind_Press"/>
    Public Function Calc_Wind_Press(_Riser As ClsRiser, _FEA As ClsRisFEA, IsLined As Boolean, Dummy As Boolean, _DynMode As ClsDynMode) As ClsOutput_Collection Implements IStackWindStandardBase.Calc_Wind_Press
        Dim Out As New ClsOutput_Collection

        ' Stores the model and mode passed in, so later calls such as RisElems and Basis see the
        ' same FEA used for these loads.
        FEA = _FEA
        DynMode = _DynMode

        ' Rebuilds loads from scratch on each call, so repeated calculations do not stack loads on
        ' the model.
        WindLoads.Clear()

        Call Out.AddHdr(0, "Wind Pressures Manual", "Wind Pressures Manually Entered")
        Call Out.AddBlank()

        ' These parallel lists are the pressure profile that List_Lookup reads below. They are in
        ' collection order, which Validate keeps descending by elevation.
        Dim ElevsList As New List(Of Double)
        Dim WindList As New List(Of Double)
        For Each item As ClsWind_Manual In Me
            ElevsList.Add(item.Elevation)
            WindList.Add(item.Pressure)
        Next

        Dim Table As New ClsTableData(Me)
        Table.Cols.AddDouble("Elev", "", PublicUnits.Unit.Elevation.Places3, ElevsList)
        Table.Cols.AddDouble("Press", "", PublicUnits.Unit.WindPress.Psf_KPa, WindList)
        Table.Notes.AddLine("This data was manually entered by the user.")

        Out.Add(Table.Output())

        Table = Nothing

        '----- WIND LOADS -----
        Dim LoadElevs As New List(Of Double)
        Dim LoadHts As New List(Of Double)
        Dim LoadPress_psf As New List(Of Double)
        Dim UniformAreas As New List(Of Double)
        Dim TotalAreas As New List(Of Double)
        Dim UniformForces As New List(Of Double)
        Dim TotalForces As New List(Of Double)
        WindPress.Clear()
        ' Produces one load per riser element. WindPress, WindLoads and the table rows all come
        ' out in RisElems order.
        For RisElem_i = 0 To FEA.RisElems.Count - 1
            Dim RisElem = FEA.RisElems(RisElem_i)
            Dim ElevTop = RisElem.Elevation
            ' An element's height is the distance from its bottom elevation, supplied by the
            ' element collection, up to its own top elevation.
            Dim ElevBot = FEA.RisElems.ElBot(RisElem)
            Dim dElev = ElevTop - ElevBot

            Dim Area_ft = RisElem.WindAreas.Total
            Dim TotalArea_ft = Area_ft * dElev
            ' The pressure is taken at the element's top elevation from the entered profile. The
            ' table note describes this value as interpolated.
            Dim Press_top_Elem5 = ValretroFunctions.List_Lookup(ElevsList, WindList, ElevTop, True, True)

            ' Worked example: top 60, bottom 40 gives dElev 20. With 25 psf and a uniform area of
            ' 2 ft²/ft, the force is 50 lb/ft and the total is 1000 lb.
            Dim Force_per_ft = Press_top_Elem5 * Area_ft
            Dim TotalForce = Force_per_ft * dElev

            'Add to list
            LoadElevs.Add(ElevTop)
            LoadHts.Add(dElev)
            LoadPress_psf.Add(Press_top_Elem5)
            UniformAreas.Add(Area_ft)
            TotalAreas.Add(TotalArea_ft)
            UniformForces.Add(Force_per_ft)
            TotalForces.Add(TotalForce)
            WindPress.Add(Press_top_Elem5)

            ' The load goes on FEA.Members at the same index as the element. This requires Members
            ' and RisElems to line up one to one.
            WindLoads.AddMembUni_lb_per_ft("Wind Loads", FEA.Members(RisElem_i).Num, Force_per_ft, "Wind")
        Next
        ' Appends the sums as one extra row, so the Ht, Area Total and Force Total columns are one
        ' longer than the other columns.
        LoadHts.Add(LoadHts.Sum)
        TotalAreas.Add(TotalAreas.Sum)
        TotalForces.Add(TotalForces.Sum)

        ' This second table reports the per-element loads computed in the loop. The table before
        ' it only echoes the input.
        Table = New ClsTableData(Me, 1, "Wind Loads Manual", "Wind Loads", "", True)
        Table.Cols.AddDouble("Elev", "", PublicUnits.Unit.Elevation.Places3, LoadElevs)
        Table.Cols.AddDouble("Ht", "", PublicUnits.Unit.Elevation.Places3, LoadHts)
        Table.Cols.AddDouble("Press", "", PublicUnits.Unit.WindPress.Psf_KPa, LoadPress_psf)
        Table.Cols.AddDouble("Area", "Uniform", PublicUnits.Unit.WindArea, UniformAreas)
        Table.Cols.AddDouble("Area", "Total", PublicUnits.Unit.Area.Ft_m_2place, TotalAreas)
        Table.Cols.AddDouble("Force", "Uniform", PublicUnits.Unit.UniformForce.Lb_ft, UniformForces)
        Table.Cols.AddDouble("Force", "Total", PublicUnits.Unit.Force.Lb_N, TotalForces)
        Table.Notes.AddLine("Press        = Wind pressure at elevation, interpolated based upon manual values entered")
        Table.Notes.AddLine("Area Uniform = Uniform wind area per unit length, includes shape factors.")
        Table.Notes.AddLine("Area Total   = Total Wind Area for element:  Area_Uniform * Ht")
        Table.Notes.AddLine("Force Uniform= Uniform force:  Press * Area_Uniform")
        Table.Notes.AddLine("Force Total  = Total Force on Element:  Force_Uniform*Ht")

        Out.Add(Table.Output())

        Table = Nothing


        Return Out

    End Function

    ''' <inheritdoc cref="Mathcad_Anchor_Loads.Get_Wind_Press"/>
    Public Function Get_Wind_Press(elev As Double) As Double

        'We assume the UDL is constant all along a given length
        For i = 0 To Count - 2
            ' Scans consecutive pairs as (Top, Bot] bands and returns the upper entry's pressure,
            ' a step profile. Example with rows (100, 30), (50, 25), (0, 20): elev 33 falls in (0,
            ' 50] and returns 25.
            Dim Top = Me(i)
            Dim Bot = Me(i + 1)
            ' The band includes its top elevation and excludes its bottom, so an elevation exactly
            ' on a row gets that row's pressure.
            If elev <= Top.Elevation And elev > Bot.Elevation Then
                Return Top.Pressure
            End If
        Next

        ' Elevations above the first row or at or below the last row fall through to the last
        ' entry's pressure. With the example rows, 120 returns 20.
        Return Me(Count - 1).Pressure

    End Function

    ''' <inheritdoc cref="Mathcad_Anchor_Loads.WindLoadsOutput"/>
    Public Function WindLoadsOutput(FEA As ClsRisFEA) As ClsOutput_Collection Implements IStackWindStandardBase.WindLoadsOutput
        ' Formats the WindLoads that Calc_Wind_Press filled, adjusted by the global reference
        ' elevation.
        Return WindLoads.Generate_Output(FEA, GlobalVars.RefElevs.Elev_Adj, "Wind Loads Applied to Model", "Wind loads Applied to Model", "")
    End Function

    ''' <inheritdoc cref="Mathcad_Anchor_Loads.WindLoadsStaticOutput"/>
    Public Function WindLoadsStaticOutput(FEA As ClsRisFEA) As ClsOutput_Collection Implements IStackWindStandardBase.WindLoadsStaticOutput
        ' Manual wind produces no static loads, so an empty output is returned.
        Return New ClsOutput_Collection
    End Function

    ''' <inheritdoc cref="Mathcad_Anchor_Loads.ClsWindConversion"/>
    Public ReadOnly Property Basis As ClsWindConversion Implements IStackWindStandardBase.Basis
        Get
            'Need to calc an equivalent wind to be used in the analysis

            'All we're after is the total base shear and moement which the wind code does not change

            'We'll assume ASCE 7-05 Cat II and Exp C as the conversion code and use the original code
            '   pressure at 33 ft [10 m]

            '----- ASCE 7-05 CAT II -----
            Dim PressRef33 = Me.Get_Wind_Press(33)

            'Need to use damping to compute load
            Dim DampMode As ClsDynMode
            ' FEA must be set, normally by Calc_Wind_Press, before Basis is read. The
            ' lowest-frequency mode is used when any modes exist.
            If FEA.DynModes.Count > 0 Then
                DampMode = FEA.DynModes.MinFreqMode
            Else
                ' With no computed modes, a mode with frequency 0.9 is used instead.
                DampMode = New ClsDynMode With {.Frequency = 0.9}
            End If

            'Just use ASCE705 Cat II and Exp C
            'Need the dynamic amplification factor since this is manual wind
            Dim WindASCE705_Equiv As ClsWind_ASCE705 = New ClsWind_ASCE705(0.0, "C", "II") With {.FEA = FEA, .DynMode = DampMode}

            'This folllows the inverse procedure of Solve_Wind().  We do not include Iz in the Gust Factor because the 
            'desired pressure is referenced to 33 feet.

            'Get the equivalent wind speed which produces the same pressure at 33 ft [10 m]
            'This includes the DAF and is consistent with the force convert function.
            Dim V05 = WindASCE705_Equiv.Equiv_Speed_ASCE705(33, PressRef33)

            '----- ASCE 7-05 REF CAT -----
            WindASCE705_Equiv = New ClsWind_ASCE705(V05, "C", "II") 'Other properties are not needed

            ' The converted basis's output text is cleared and replaced with an explanation of the
            ' manual-to-ASCE conversion.
            Dim Out = WindASCE705_Equiv.Basis.Output
            Out.Clear()
            Out.AddHdr(0, "Manual Equiv Wind", "Convert Manual Wind Pressures to Equivalent Wind")
            Out.AddBlank()
            Out.AddLine("Since Manual Wind pressures were entered, we arbitrarily determine the equivalent wind speed")
            Out.AddLine("assuming ASCE 7-05, Cat II and Exp C which produces the same wind pressure at 33 ft [10 m].")
            Out.Add("V05", "Equivalent Velocity for ASCE 7-05, Cat II, Exp C", V05, "ENGLISH", PublicUnits.Unit.Velocity.Mph_mPers)

            ' The header, lines and V05 parameter above are written into
            ' WindASCE705_Equiv.Basis.Output before this basis is returned.
            Return WindASCE705_Equiv.Basis

        End Get
    End Property

#End Region 'Methods - Misc

#End Region 'Methods
#Region "IDisposable"

    Public Overloads Sub Dispose() Implements IDisposable.Dispose

    End Sub

#End Region

End Class

''' <summary>
''' UI-facing wind standard. It shows a title and an editor button, and forwards its wind-standard
''' members to WindManualList, the ClsWind_Manual_Collection that holds the pressures, loads and FEA
''' state.
''' </summary>
<Serializable()>
Public Class ClsWind_ManualNew
    Inherits WPFNotificationsBase
    Implements IUserInput
    Implements IStackWindStandard

#Region "Properties - Standard"

    ''' <summary>
    ''' This is the name used as the key
    ''' </summary>
    Public Property Title As String = "Standard: Wind Manual"

    ''' <summary>
    ''' Title entry bound to the Title property by name, with Title as its description.
    ''' </summary>
    Public Property TitleUI As New UIEntry(Me, NameOf(Title), PublicConst.UITypes.Title, PublicUnits.Unit.String, Title, "Manual Wind Pressures") With {.Description = Title}

    ''' <summary>
    ''' Display-only text for the button row. It reports the row count, so three rows show "3
    ''' Entries". Assigned values are ignored.
    ''' </summary>
    Public Property WindManual As String
        Get
            If WindManualList IsNot Nothing Then
                Return WindManualList.Count.ToString & " Entries"
            Else
                Return "0 Entries"
            End If
        End Get
        Set(value As String)

        End Set
    End Property

    ''' <summary>
    ''' Clicking the button runs WindManualClick.
    ''' </summary>
    Public Property WindManualUI As New UIButton(Me, NameOf(WindManual), "Wind Manual", "") With {.Description = "Launch Wind Manual", .ClickMethod = AddressOf WindManualClick}
    Public Property WindManualList As New ClsWind_Manual_Collection

    ''' <summary>
    ''' Opens the grid editor on WindManualList, then raises the WindManual change so the entry
    ''' count shown in the UI refreshes.
    ''' </summary>
    Public Sub WindManualClick()

        WPFUserInputDG.Edit(WindManualList, "Manual Wind Pressure", 800, 450, True)
        RaisePropertyChanged(NameOf(WindManual))
    End Sub

    ''' <inheritdoc cref="Mathcad_Anchor_Loads.RisElems"/>
    Public Property RisElems As ClsRisElem_Collection Implements IStackWindStandardBase.RisElems
        Get
            ' Reads FEA through WindManualList, so this shares the element list with the
            ' collection's own RisElems.
            If FEA Is Nothing OrElse FEA.RisElems Is Nothing Then Return New ClsRisElem_Collection
            Return FEA.RisElems
        End Get
        Set(value As ClsRisElem_Collection)
            If FEA Is Nothing OrElse FEA.RisElems Is Nothing Then Exit Property
            FEA.RisElems = value
        End Set
    End Property

#End Region 'Properties - Standard

#Region "Standard to collection"

    ''' <summary>
    ''' The code description, Code_Wind, loads, pressures, FEA and DynMode all live in
    ''' WindManualList. Replacing WindManualList therefore replaces all of them at once.
    ''' </summary>
    Public Property CodeDesc As String Implements IStackWindStandardBase.CodeDesc
        Get
            Return WindManualList.CodeDesc
        End Get
        Set(value As String)
            WindManualList.CodeDesc = value
        End Set
    End Property

    Public Property Code_Wind As String Implements IStackWindStandardBase.Code_Wind
        Get
            Return WindManualList.Code_Wind
        End Get
        Set(Value As String)
            WindManualList.Code_Wind = Value
        End Set
    End Property

    Public Property WindLoads As ClsMembJointLoad_Collection Implements IStackWindStandardBase.WindLoads
        Get
            Return WindManualList.WindLoads
        End Get
        Set(value As ClsMembJointLoad_Collection)
            WindManualList.WindLoads = value
        End Set
    End Property

    ''' <inheritdoc cref="ClsStackWindStandard.WindLoadsStatic"/>
    Public Property WindLoadsStatic As ClsMembJointLoad_Collection Implements IStackWindStandardBase.WindLoadsStatic

    ''' <inheritdoc cref="Mathcad_Anchor_Loads.Codes"/>
    <Parents.NoParent>
    Public Property Codes As ClsCodes

    ''' <inheritdoc cref="Mathcad_Anchor_Loads.WindLoadsOutput"/>
    Public Function WindLoadsOutput(FEA As ClsRisFEA) As ClsOutput_Collection Implements IStackWindStandardBase.WindLoadsOutput
        Return WindLoads.Generate_Output(FEA, GlobalVars.RefElevs.Elev_Adj, "Wind Loads Applied to Model", "Wind loads Applied to Model", "")
    End Function

    ''' <inheritdoc cref="Mathcad_Anchor_Loads.WindLoadsStaticOutput"/>
    Public Function WindLoadsStaticOutput(FEA As ClsRisFEA) As ClsOutput_Collection Implements IStackWindStandardBase.WindLoadsStaticOutput
        Return New ClsOutput_Collection
    End Function

    ''' <inheritdoc cref="Mathcad_Anchor_Loads.DampCriteria"/>
    Public ReadOnly Property DampCriteria As ClsDamp_Criteria
        Get
            Return GlobalValretroStack.StackSys?.DampCriteria
        End Get
    End Property

    ''' <summary>
    ''' Returns the collection's list itself, so List_qz and WindPress here refer to the same list,
    ''' unlike in the collection where they are separate.
    ''' </summary>
    Public Property WindPress As List(Of [Object]) Implements IStackWindStandardBase.WindPress
        Get
            Return WindManualList.WindPress
        End Get
        Set(value As List(Of [Object]))
            WindManualList.WindPress = value
        End Set
    End Property

    ''' <inheritdoc cref="Mathcad_Anchor_Loads.List_qz"/>
    Public Property List_qz As List(Of [Object]) Implements IStackWindStandardBase.List_qz
        Get
            ' Goes through WindPress, so reading or writing List_qz reads or writes
            ' WindManualList.WindPress.
            Return WindPress
        End Get
        Set(value As List(Of [Object]))
            WindPress = value
        End Set
    End Property

    ''' <summary>
    ''' Calc_Wind_Press sets WindManualList.FEA, so this returns the model from the last
    ''' calculation.
    ''' </summary>
    Public Property FEA As ClsRisFEA Implements IStackWindStandardBase.FEA
        Get
            Return WindManualList.FEA
        End Get
        Set(value As ClsRisFEA)
            WindManualList.FEA = value
        End Set
    End Property

    Public Property DynMode As ClsDynMode Implements IStackWindStandardBase.DynMode
        Get
            Return WindManualList.DynMode
        End Get
        Set(value As ClsDynMode)
            WindManualList.DynMode = value
        End Set
    End Property

    Public ReadOnly Property DescriptionLong As String Implements IStackWindStandardBase.DescriptionLong
        Get
            Return WindManualList.DescriptionLong
        End Get
    End Property

    Public ReadOnly Property DescriptionShort As String Implements IStackWindStandardBase.DescriptionShort
        Get
            Return WindManualList.DescriptionShort
        End Get
    End Property

    Public ReadOnly Property DescriptionBasis As String Implements IStackWindStandardBase.DescriptionBasis
        Get
            Return WindManualList.DescriptionBasis
        End Get
    End Property

    Public ReadOnly Property InputEcho As ClsOutput_Collection Implements IStackWindStandardBase.InputEcho
        Get
            Return WindManualList.InputEcho
        End Get
    End Property

    Public ReadOnly Property Basis As ClsWindConversion Implements IStackWindStandardBase.Basis
        Get
            'Need to calc an equivalent wind to be used in the analysis

            'All we're after is the total base shear and moement which the wind code does not change

            'We'll assume ASCE 7-05 Cat II and Exp C as the conversion code and use the original code
            '   pressure at 33 ft [10 m]

            '----- ASCE 7-05 CAT II -----
            Dim PressRef33 = Me.Get_Wind_Press(33)

            'Need to use damping to compute load
            Dim DampMode As ClsDynMode
            ' Same conversion as the collection's Basis, except the first ASCE 7-05 object is
            ' given this wrapper as its Parent. The reference pressure comes from the step lookup
            ' in Get_Wind_Press.
            If FEA.DynModes.Count > 0 Then
                DampMode = FEA.DynModes.MinFreqMode
            Else
                DampMode = New ClsDynMode With {.Frequency = 0.9}
            End If

            'Just use ASCE705 Cat II and Exp C
            'Need the dynamic amplification factor since this is manual wind
            Dim WindASCE705_Equiv As New ClsWind_ASCE705(0.0, "C", "II") With {.FEA = FEA, .DynMode = DampMode, .Parent = Me}

            'This folllows the inverse procedure of Solve_Wind().  We do not include Iz in the Gust Factor because the 
            'desired pressure is referenced to 33 feet.

            'Get the equivalent wind speed which produces the same pressure at 33 ft [10 m]
            'This includes the DAF and is consistent with the force convert function.
            Dim V05 = WindASCE705_Equiv.Equiv_Speed_ASCE705(33, PressRef33)

            '----- ASCE 7-05 REF CAT -----
            WindASCE705_Equiv = New ClsWind_ASCE705(V05, "C", "II") 'Other properties are not needed

            ' The conversion header and the V05 line replace the converted basis's own output
            ' text.
            Dim Out = WindASCE705_Equiv.Basis.Output
            Out.Clear()
            Out.AddHdr(0, "Manual Equiv Wind", "Convert Manual Wind Pressures to Equivalent Wind")
            Out.AddBlank()
            Out.AddLine("Since Manual Wind pressures were entered, we arbitrarily determine the equivalent wind speed")
            Out.AddLine("assuming ASCE 7-05, Cat II and Exp C which produces the same wind pressure at 33 ft [10 m].")
            Out.Add("V05", "Equivalent Velocity for ASCE 7-05, Cat II, Exp C", V05, "ENGLISH", PublicUnits.Unit.Velocity.Mph_mPers)

            Return WindASCE705_Equiv.Basis

        End Get
    End Property


#End Region 'Standard to collection
#Region "Methods - Help"

    ''' <summary>
    ''' Help is built from a fresh ClsWind_Manual, so it describes one pressure row rather than this
    ''' wrapper.
    ''' </summary>
    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            'Use ClsWind_Manual
            Return HelpBuilders.HelpBuilder.Standard(New ClsWind_Manual(), "Wind Manual Pressures ", "", "", " ", Nothing, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

#End Region 'Methods - Help

#Region "Methods - Inputs"

    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            ' The order of this array is the order of the entries in the input UI: title first,
            ' then the editor button.
            Return New IEntry() {TitleUI, WindManualUI}
        End Get
    End Property

#End Region 'Methods - Inputs

#Region "Constructors"

    Public Sub New()
        ' Sets the display header. WindManualList is created by its initializer with one default
        ' row.
        Header = "Wind Manual"
    End Sub

#End Region 'Constructors

#Region "Methods"

    ''' <inheritdoc cref="Templates.Cloning.IDeepCloneable.Clone"/>
    Public Overloads Function Clone() As ClsWind_ManualNew
        ' The clone gets cloned copies of the collection and of WindLoadsStatic, then passes
        ' through Extensions.With.
        Dim System As New ClsWind_ManualNew With {
            .WindManualList = WindManualList.Clone,
            .WindLoadsStatic = WindLoadsStatic.Clone
        }

        Return Extensions.[With](System)
    End Function

    ''' <inheritdoc cref="IUserInputs.Validate"/>
    Public Shadows Sub Validate()
        ' Clears all errors recorded on this object each time it validates.
        ClearErrorsAll()

        If GlobalVars.IsLiftAnalysis Then

        End If
    End Sub

    ''' <inheritdoc cref="Templates.IBasic.FileIO(String)"/>
    Public Overrides Sub FileIO(ByVal prefix As String) Implements IStackWindStandard.FileIO
        ' File input and output is handled entirely by the collection, under the "MANUAL." key it
        ' appends to prefix.
        Call WindManualList.FileIO(prefix)
    End Sub

    Public Function Calc_Wind_Press(_Riser As ClsRiser, feaModel As ClsRisFEA, IsLined As Boolean, Dummy As Boolean, DynMode As ClsDynMode) As ClsOutput_Collection Implements IStackWindStandardBase.Calc_Wind_Press
        ' The collection stores feaModel and DynMode as its own FEA and DynMode, so this wrapper's
        ' FEA and DynMode change with each call.
        Return WindManualList.Calc_Wind_Press(_Riser, feaModel, IsLined, Dummy, DynMode)
    End Function

    ''' <inheritdoc cref="Mathcad_Anchor_Loads.Get_Wind_Press"/>
    Public Function Get_Wind_Press(elev As Double) As Double
        ' Uses the collection's step lookup, so the same band rules and last-entry fallback apply.
        Return WindManualList.Get_Wind_Press(elev)
    End Function

    ''' <inheritdoc cref="Mathcad_Anchor_Loads.ShapeFactorCylinder"/>
    Public Function ShapeFactorCylinder(OD_ft As Double, Optional OverallHt_ft As Double = 0.0, Optional WindElev_ft As Double = 0.0) As Parameter Implements IStackWindStandardBase.ShapeFactorCylinder
        ' Only OD_ft is forwarded. The collection's factor depends on diameter alone.
        Return WindManualList.ShapeFactorCylinder(OD_ft)
    End Function

#End Region 'Methods

End Class

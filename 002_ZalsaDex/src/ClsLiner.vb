' Models a chimney liner as a riser that sits inside the main stack. It builds 3D entities,
' support displacement tables and a single-column load matrix for the liner's own analysis.
' ClsLiner hides the riser subsystems a liner does not use, draws one copy of the riser geometry
' for each liner position given by ClsLinerInputs, and takes its guide displacements from a solved
' stack model (ClsRisFEA). LinerGuide and LinerGuideCollection hold and validate the elevations
' where the liner is laterally restrained, and the collection is expected in descending elevation
' order. Validation on both classes is guarded by DisableValidation so that property setters that
' call Validate do not recurse.
Imports ClosedXML
Imports devDept.Eyeshot
Imports ZalsaDex.Help
Imports ZalsaDex.HelpBuilders
Imports ZalsaDex.Parameters
Imports ZalsaDex.PublicUnits
Imports ZalsaDex.Reports.Add
Imports ZalsaDex.ReportsOld
Imports ZalsaDex.Units
Imports PdfSharp.Drawing
Imports SautinSoft.Document
Imports System.CodeDom
Imports System.Windows
Imports System.Windows.Media

#Region "Classes - Liner"
<Serializable> Public Class ClsLiner
    Inherits ClsRiser
    Implements IModelBuild
    Public Property LocalModel As Boolean
    Sub New()
        LinerInputsUI = New UIButton(Me, "LinerInputsButtonText", "Liner", "Click to select the quantity and configuration of liners.", "LinerInputsUI") With {.Description = "Liner(s) quantity and configuration", .SetVisibility = Function(x As ClsLiner) x.Include, .ClickMethod = AddressOf LinerInputsClick, .Col0Color = Brushes.AliceBlue}
        LocalModel = False
        Defaults()
    End Sub
    ''' <summary>
    ''' Switches off the riser features a liner does not use (guying, ladders, platforms, piping,
    ''' jackets, external loads, baseplate, floor, vibration, support chair) and sets the layer,
    ''' headers and settings. DisableValidation is cleared last so that setting these values does
    ''' not trigger validation.
    ''' </summary>
    Protected Overrides Sub Defaults()
        GuySys.Visible = False
        Ladders.Visible = False
        Platforms.Visible = False
        Piping.Visible = False
        Jackets.Visible = False
        ExtLoads.Visible = False
        Baseplate.Visible = False
        Floor.Visible = False
        VibrationShow = False
        SupportChair.Visible = False

        Layer = "Liner"
        RiserType = "Liner "
        Header = "Liner "
        Settings = New RiserSettings("Liner ", False, True, True, True, False, True)

        DisableValidation = False
    End Sub
    Public Function TopElev() As Double
        Return Dims.RiserHt
    End Function
    Public Function BotElev() As Double
        Return Dims.BottomElevation
    End Function
#Region "Liner - Inputs"
    ''' <summary>
    ''' Assigning new inputs revalidates the liner right away, so the error state follows the
    ''' current liner configuration.
    ''' </summary>
    Public Property LinerInputs() As ClsLinerInputs
        Set(ByVal value As ClsLinerInputs)
            _LinerInputs = value
            Validate()
        End Set
        Get
            Return _LinerInputs
        End Get
    End Property
    Private _LinerInputs As New ClsLinerInputs With {.Parent = Me}
    Public ReadOnly Property LinerInputsButtonText As String
        Get
            Return LinerInputs.ButtonText
        End Get
    End Property
    Public Property LinerInputsUI() As UIButton
        Set(ByVal value As UIButton)
            _LinerInputsUI = value
        End Set
        Get
            Return _LinerInputsUI
        End Get
    End Property
    Private _LinerInputsUI As UIButton
    ''' <summary>
    ''' Edit returns True only when the user accepts the dialog. The parent is then set again,
    ''' because an edited instance may not point back to this liner. EntitiesChanged is flagged so
    ''' that the 3D geometry is rebuilt.
    ''' </summary>
    Private Sub LinerInputsClick()
        If LinerInputs.Edit() Then
            LinerInputs.Parent = Me
            LinerInputs.EntitiesChanged = True
            Validate()
        End If
    End Sub
#End Region
    'Support Displacement Table
    Public Function SupportDisplacementTable(ByVal FEAStack As ClsRisFEA, ByVal LoadCombos As ClsLoadCombo_Collection) As ClsOutput_Collection
        ' Load numbers and descriptions come from the same filter over FEAStack.LoadInfo:
        ' non-primary loads that pass CheckStress. Position i in one list therefore matches
        ' position i in the other.
        Dim LoadNumbers As List(Of Integer) = GetLoadNumbers(FEAStack, LoadCombos)
        Dim LoadDescriptions As List(Of String) = GetLoadDescriptions(FEAStack, LoadCombos)
        ' The column headers come from the supports of load case 1, and include the fixed base as
        ' the first entry. Each later load case must return the same supports in the same order,
        ' because displacements are matched to columns only by position.
        Dim SupportHeaders As List(Of String) = GetSupportHeaders(FEAStack)
        Dim Displacements As List(Of List(Of Double)) = SupportHeaders.Select(Function(SupportHeader) New List(Of Double)).ToList
        Dim Notes As New List(Of Parameter)
        For Each LoadNumber In LoadNumbers
            Notes.Add(New Parameter($"Load Case {LoadNumber}", LoadDescriptions(LoadNumbers.IndexOf(LoadNumber))))
            Dim LoadSupports As ClsSupport_Collection = GetRiserSupports(FEAStack, LoadNumber)
            For Each Support In LoadSupports
                ' IndexOf places each support's displacement in the column of the same position.
                ' For example, with a fixed base and two guides, index 0 is the base, and indices
                ' 1 and 2 are the guides in ascending elevation.
                Displacements(LoadSupports.IndexOf(Support)).Add(Support.DisplacementX.Inches)
            Next
        Next
        Dim out As New ClsTableData(Me, 1, "Liner Support Displacements",
                                    "Summary of Liner Support Displacements by Load Case",
                                    "Displacements are applied at Liner Guides and resulting Stresses Determined",
                                    False, True, True)
        out.Cols.AddInteger(LoadNumbers, "Load", "Case")
        For Each SupportHeader In SupportHeaders
            out.Cols.AddDouble("Elevation", SupportHeader, Unit.Length.In_mm, Displacements(SupportHeaders.IndexOf(SupportHeader)))
        Next
        For Each Note In Notes
            out.Notes.Add(Note)
        Next
        ' Notes list each load case number with its long description, so the table itself only
        ' needs to show case numbers.
        Return out.Output(Nothing, True)
    End Function
    Private Function GetLoadNumbers(ByVal FEAStack As ClsRisFEA, ByVal LoadCombos As ClsLoadCombo_Collection) As List(Of Integer)
        Return FEAStack.LoadInfo.Where(Function(LoadInfo) Not LoadInfo.PrimaryLoad AndAlso LoadCombos.CheckStress(LoadInfo.LoadNum)).Select(Function(LoadInfo) LoadInfo.LoadNum).ToList
    End Function
    Private Function GetLoadDescriptions(ByVal FEAStack As ClsRisFEA, ByVal LoadCombos As ClsLoadCombo_Collection) As List(Of String)
        Return FEAStack.LoadInfo.Where(Function(LoadInfo) Not LoadInfo.PrimaryLoad AndAlso LoadCombos.CheckStress(LoadInfo.LoadNum)).Select(Function(LoadInfo) LoadInfo.LoadDesc_Long).ToList
    End Function
    Private Function GetSupportHeaders(ByVal FEAStack As ClsRisFEA) As List(Of String)
        Return GetRiserSupports(FEAStack, 1).Select(Function(Support) $"{Unit.Elevation.Flex3.SendStrToForm(Support.Elevation, True, False)}").ToList
    End Function
    ''' <summary>
    ''' Changes the passed combination in place by attaching the primary loads to it, then wraps it
    ''' as the only entry of a new collection.
    ''' </summary>
    Public Function LoadsComboLiner(ByVal PrimaryLoads As ClsLoadPrimary_Collection, ByVal MainStackCombo As ClsLoadCombo) As ClsLoadCombo_Collection
        MainStackCombo.PrimaryLoads = PrimaryLoads
        Return New ClsLoadCombo_Collection From {MainStackCombo}
    End Function
    Public Function Create_Load_Matrix_Liner(ByVal Joints As ClsJoint_Collection, ByVal PrimaryLoads As ClsLoadPrimary_Collection, ByVal ComboLoads As ClsLoadCombo_Collection, ByRef LoadInfo As FEA_LoadInfo.ClsLoadInfo_Collection) As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix
        'Columns = Each Combo Loads
        Dim LoadMatrixStack As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = GlobalValretroStack.StackSys.Create_Load_Matrix(Joints, PrimaryLoads, ComboLoads, LoadInfo)
        ' The stack system builds the full load matrix, with one column per combination, and fills
        ' LoadInfo by reference. Only the last column is kept, in a new RowCount × 1 matrix. For
        ' example, a 120 × 5 matrix becomes 120 × 1 and holds the values of column 4. The source
        ' must have at least one column, or Column(-1) is requested.
        Dim ColumnNum As Integer = LoadMatrixStack.ColumnCount - 1
        Dim TempColumn As MathNet.Numerics.LinearAlgebra.Vector(Of Double) = LoadMatrixStack.Column(ColumnNum)
        LoadMatrixStack = New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(LoadMatrixStack.RowCount, 1)
        LoadMatrixStack.SetColumn(0, TempColumn)
        Return LoadMatrixStack
    End Function
    'Support Selection
    Public Function GetRiserSupports(ByVal FEAStack As ClsRisFEA, ByVal LoadNum As Integer) As ClsSupport_Collection
        ' The loop only checks that LoadNum exists in LoadInfo: it returns on the first match.
        ' When no entry matches, for example when load case 1 is absent, an empty collection is
        ' returned and the displacement table gets no support columns.
        For Each Load1 In FEAStack.LoadInfo.Where(Function(x) x.LoadNum = LoadNum)
            Dim GuideSupports As New ClsSupport_Collection
            With GuideSupports
                .Clear()
                ' The base is modelled as fully fixed at the liner bottom elevation, with all six
                ' restraint flags set.
                .Add(New ClsSupport("Fixed", BotElev(), 1, 1, 1, 1, 1, 1))
                For Each Support In Supports.OrderBy(Function(x) x.Elevation)
                    ' Each guide is matched to the stack joint at the same elevation on the centre
                    ' line. The resultant deflection of that joint for this load case, in inches,
                    ' becomes the imposed displacement on a guide that restrains only the first
                    ' and third degrees of freedom.
                    Dim JointNum = FEAStack.Joints.FindJointNum(0, Support.Elevation, 0, True)
                    Dim Disp = FEAStack.JointDeflections.GetItem(JointNum, LoadNum).Dres.Inches.Value
                    .Add(New ClsSupport("Guide w/ Displacement", Support.Elevation, 1, 0, 1, 0, 0, 0, Disp))
                Next
                Return GuideSupports
            End With
        Next
        Return New ClsSupport_Collection
    End Function
#Region "Model - 3D Build"
    Public Overrides Sub ModelBuild(ByVal Eyeshot3D As UCEyeshot3D, Optional ByVal UpdateTextArrowSliders As Boolean = True) Implements ZalsaDex.IModelBuild.ModelBuild
        Try
            ValretroLog.ValretroLogAppend("Start Panels.Model3d Method.", False)
            'Build 3d objects.
            Eyeshot3D.BuildLayers({"Liner", "Stack", "Dimensions", "Material", "Thickness", "Flare Tip", "Stiffeners - Rings", "Stiffeners - Vertical", "Supports", "Structural Flange", "Breach", "Nozzle", "Floor", "Elevations Stack", "Elevations Stiffeners", "Elevations Struc Flanges", "Elevations Field Welds", "Elevations Platforms", "Elevation Floor"})
            ' LocalModel is True only for this call, so Entities_Riser adds the material,
            ' thickness and dimension entities and the parent stack. It is reset straight
            ' afterwards and again in the Catch block, so that later builds of the whole stack do
            ' not pick up these extras.
            LocalModel = True
            Dim RiserEntities As EntityList = Me.Entities_Riser()
            LocalModel = False
            'Exit if no entities.
            If RiserEntities Is Nothing Then Exit Sub
            If RiserEntities IsNot Nothing AndAlso Eyeshot3D.VPDesign.Entities IsNot Nothing Then Eyeshot3D.VPDesign.Entities.AddRange(RiserEntities)
            Eyeshot3D.Update(UpdateTextArrowSliders)
            ValretroLog.ValretroLogAppend("End Panels.Model3d Method.", False)
        Catch ex As Exception
            LocalModel = False
            ValretroLog.ValretroLogAppend($"Error in Panels.Model3d Method: {ex.Message}", False)
        End Try
    End Sub
    Public Overrides Function Entities_Riser(Optional Adjust As ClsEntitiesAdjust = Nothing) As EntityList
        Dim RiserEntities As New EntityList
        ' Each centre point yields a full copy of the riser and its sub-items, shifted by a
        ' ClsEntitiesAdjust built from the point and its index. Any Adjust argument passed in is
        ' overwritten. If two centre points are equal, IndexOf gives both the first index.
        Dim RandomCenterPoints As List(Of devDept.Geometry.Vector3D) = LinerInputs.CenterPoints()
        For Each CenterPoint In RandomCenterPoints
            Adjust = New ClsEntitiesAdjust(RandomCenterPoints.IndexOf(CenterPoint), CenterPoint)
            RiserEntities.AddRange(MyBase.Entities_Riser(Adjust))
            For Each RiserSubItem In RiserSubItems()
                ' Sub-items are first queried without adjustment to see whether they produce any
                ' geometry, and only those that do are asked again for adjusted entities.
                If RiserSubItem.Entities(Nothing).HasItems Then RiserEntities.AddRange(RiserSubItem.Entities(Adjust))
            Next
        Next
        ' The local-model extras are added once, not once per liner. The parent riser's geometry
        ' is moved to the "Stack" layer so that it can be shown or hidden separately from the
        ' liner.
        If LocalModel Then
            'Add Material and Thickness if Local Model.
            RiserEntities.AddRange(Me.Entities_Material())
            RiserEntities.AddRange(Me.Entities_Thickness)
            RiserEntities.AddRange(Me.Entities_Dimensions)
            Dim ParentRiser As ClsRiser = Parents.FindParent(Of ClsRiser)(Me)
            If ParentRiser IsNot Nothing AndAlso LocalModel Then RiserEntities.AddRange(ParentRiser.Entities_Riser().LayerChange("Stack"))
        End If
        Return RiserEntities
    End Function
#End Region
#Region "User Input"
    Public Overrides ReadOnly Property UserInput As IEnumerable(Of IEntry)
        Get
            Dim OutEntries = MyBase.UserInput.ToList
            ' The liner quantity and configuration button goes at position 2, after the first two
            ' base entries. The base list must have at least two entries for this insert to
            ' succeed.
            OutEntries.Insert(2, LinerInputsUI)
            Return OutEntries
        End Get
    End Property
#End Region
#Region "File I/O"
    Public Overrides Sub FileIO(prefix As String)
        MyBase.FileIO(prefix)
        ' Liner inputs use the riser prefix with an extra underscore, so their keys stay separate
        ' from the base riser fields.
        LinerInputs.FileIO(prefix & "_")
    End Sub
#End Region
#Region "Validate"
    Public Overrides Sub Validate()
        ' DisableValidation prevents re-entry while setters fire during validation. It is cleared
        ' briefly around MyBase.Validate, because the base method also checks the flag and would
        ' otherwise exit at once.
        If DisableValidation Then Exit Sub
        DisableValidation = True
        ClearErrorsAll()
        If Not Include Then
            DisableValidation = False
            Exit Sub
        End If
        'Include Error Tracking.
        Include.RaisePropertyChanged()
        RaisePropertyChanged("LinerInputsButtonText")
        If Include Then
            DisableValidation = False
            MyBase.Validate()
            DisableValidation = True
        End If

        'Riser Supports Error Checking
        GetErrors(Supports, "SupportsButtonText", Header, True)

        RaiseModelUpdated()
        IEntryHelper.RaisePropertyChangedAll(Me)
        DisableValidation = False
    End Sub
#End Region
End Class
<Serializable> Public Class LinerGuide
    Inherits WPFNotificationsBase
    Implements IElevation, IUserInput
    Public Sub New()
        ElevationUI = New UIEntry(Me, "Elevation", PublicConst.UITypes.DoubleU, Unit.Elevation.Flex3, "Elevation", "Enter the elevation where the liner is laterally restrained by the structural shell (Windshield).", "ElevationUI") With {.Description = "Elevation of Lateral Support", .SetEnable = Function(x As LinerGuide) True, .SetVisibility = Function(x As LinerGuide) True}
        DisableValidation = False
    End Sub
    Public Property Elevation() As Double Implements IElevation.Elevation
        Set(ByVal value As Double)
            _Elevation = value
            Validate()
        End Set
        Get
            Return _Elevation
        End Get
    End Property
    Private _Elevation As Double
    Public Property ElevationUI() As UIEntry
        Set(ByVal value As UIEntry)
            _ElevationUI = value
        End Set
        Get
            Return _ElevationUI
        End Get
    End Property
    Private _ElevationUI As UIEntry
    Public ReadOnly Property UserInput() As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            Return {ElevationUI}
        End Get
    End Property
    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Return HelpBuilder.Standard(UserInput, "Liner Guide", "Liner Guide Support", "", "The elevations were lateral support is provided for the liner from the structural shell (Windshield)", Nothing, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property
    Public Overrides Sub Validate()
        If DisableValidation Then Exit Sub
        DisableValidation = True
        ClearErrorsAll()
        Header = "Liner Guide"
        ' Elevation checks run only when a global stack height is known. For example, with a stack
        ' height of 100, a guide at 99.995 gets the error because it lies within 0.01 of the top.
        ' A top guide at 94 gets the warning, and one at 96 gets neither.
        If ElevationHelper.StackHtGlobal.IsNotZero Then
            If Elevation.IsEqual(ElevationHelper.StackHtGlobal, 0.01) Then AddError("Elevation", $"For modelling purposes, the guide must be slightly below the top of the stack ({Unit.Elevation.Flex3.SendStrToForm(ElevationHelper.StackHtGlobal, True, False)}, otherwise instability in the stiffness matrix can occur", Header)
            ' Index 0 is the highest guide, because the collection is validated to be in
            ' descending order, so only the top guide is checked against the distance to the stack
            ' top.
            If Parent?.Indexof(Me) = 0 AndAlso Elevation < ElevationHelper.StackHtGlobal - 5 Then AddWarning("Elevation", "Top support is recommended to be within 5 ft [1.524 m] of top of the stack whenever possible.", "")
        End If
        ValidateParent()
        DisableValidation = False
    End Sub
    Public Overrides Sub FileIO(prefix As String)
        ' Keys are written as prefix_LINERGUIDE_ELEVATION, with a default of 0.
        prefix &= $"_LINERGUIDE_"
        ValretroFileIO.LineIO(prefix & "ELEVATION", Elevation, 0)
    End Sub
End Class
<Serializable> Public Class LinerGuideCollection
    Inherits WPFNotificationsCollectionBase(Of LinerGuide)
    Implements IUserInputs
    Public ReadOnly Property ButtonText As String
        Get
            ' An empty collection shows a prompt. Otherwise the elevations are joined with commas,
            ' and any elevation that is not above zero is skipped, so a list of only such values
            ' gives an empty string.
            Select Case Count
                Case Is = 0
                    Return "Click to Enter Elevations"
            End Select
            Dim out = ""
            Dim LineLength As Integer = 0
            For c = 0 To Count - 1
                If Val(Item(c).Elevation) > 0 Then
                    Dim xx = Unit.Elevation.Flex3.SendStrToForm(Val(Item(c).Elevation), False, True)
                    If c > 0 AndAlso LineLength > 0 Then xx = ", " & xx
                    ' The running line length counts each formatted value plus 2. Once it reaches
                    ' 40 before the last item, a trailing comma and a line break are added and the
                    ' count restarts. Because the count is then 0, the next value gets no leading
                    ' ", ". A first shown value at c > 0 also gets none.
                    LineLength += xx.Length + 2
                    If LineLength >= 40 AndAlso c < Count - 1 Then
                        out &= xx & "," & vbCrLf
                        LineLength = 0
                    Else
                        out &= xx
                    End If
                End If
            Next
            Return out
        End Get
    End Property
    Public Overrides Sub Validate()
        ClearErrorsAll()
        ClearSubCollectionErrorsAll()
        ' Requires the guides to be in descending elevation order, which the top-guide check in
        ' LinerGuide.Validate relies on. SaveEnabled and SaveToolTips are raised so that the
        ' editor's save state follows the new errors.
        ElevationHelper.ValidateElevationsDescending(Me, "Elevation")
        RaisePropertyChanged("SaveEnabled")
        RaisePropertyChanged("SaveToolTips")
        ValidateParent()
    End Sub
    Public Sub FileIO(Prefix As String)
        ValretroFileIO.FileIOExtractionDiscrete(Me)
        ' Guides are stored under Prefix_GUIDE_ with a Count key that sets how many items are read
        ' or written.
        ValretroFileIO.FileIOCollection(Me, Prefix & "_GUIDE_", "Count", "_", 0)
    End Sub
    Public Function ElevationList() As List(Of Double)
        ' Returns the elevations in collection order, which after validation is highest first.
        Return Me.Select(Function(Guide) Guide.Elevation).ToListOfDouble
    End Function
End Class
#End Region

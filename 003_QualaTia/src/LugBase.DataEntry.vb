' Gathers and reports a lug's input data: help text, an ordered list of entry fields chosen by
' attachment type and include flags, and an input-echo report. The material comes from
' EyeshotLug.Lug, and the shackle and its capacity check come from the nearest parent ClsLug.
' InputEcho builds its report in a fixed order: key image, input parameters, design category,
' shackle, material with weld stress, optional cheek, stiffener, cylinder and beam sections, and
' then the load table. When HasShackle is set it also adds section properties and shackle checks.
' Section properties are cached and cleared through ClearBackingFields, so the report can rebuild
' them from current inputs.
Option Strict Off

Imports devDept.Geometry
Imports ZalsaDex
Imports ZalsaDex.Units
Imports ZalsaDex.PublicUnits
Imports ZalsaDex.HelpBuilders
Imports System.Windows

Partial Public MustInherit Class LugBase
    Inherits WPFNotificationsBase
    Implements IUserInput
    Implements ILugBase
    Implements IShackle

#Region "Data Entry"
#Region "Help"
    Overridable ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help, ILugBase.Help
        Get
            ' Builds the help from UIEntries alone, with empty titles and no extra content, so its
            ' contents follow whatever entries the lug currently exposes.
            Return (HelpBuilder.Standard(UIEntries, "", "", "", "", Nothing, TOCLevel, HeaderTextHorizontalAlignment))
        End Get
    End Property

#End Region

    Public ReadOnly Property NdValue As Single
        Get
            ' Maps the design category to a factor: "A" gives 2, "B" gives 3, and any other value,
            ' Nothing included, gives 6.
            Select Case Category
                Case "A"
                    Return 2
                Case "B"
                    Return 3
                Case Else
                    Return 6
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Returns the stored _Nd and does not read NdValue, so the two can differ if _Nd is set from
    ''' somewhere else.
    ''' </summary>
    ReadOnly Property Nd As Dimensionless Implements ILugBase.Nd
        Get
            Return _Nd
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Clears only the section-properties cache, so the next read of LugSectionProperties builds a
    ''' new collection from the lug's current state.
    ''' </summary>
    Public Sub ClearBackingFields()
        Me._LugSectionProperties = Nothing
    End Sub

    Private _LugSectionProperties As ClsLugSectionPropertiesCollection
    Property LugSectionProperties As ClsLugSectionPropertiesCollection
        Get
            ' Built lazily with this lug as owner and the title "Tensile & Bending". Assigning
            ' Nothing through the setter also forces a rebuild on the next read.
            If _LugSectionProperties Is Nothing Then
                _LugSectionProperties = New ClsLugSectionPropertiesCollection(Me, Nothing, Nothing, "Tensile & Bending")
            End If
            Return _LugSectionProperties
        End Get
        Set(value As ClsLugSectionPropertiesCollection)
            _LugSectionProperties = value
        End Set
    End Property

    ''' <summary>
    ''' Created when the lug is created, so ShackleSelected can call FindShackle without a null
    ''' check unless the setter later assigns Nothing.
    ''' </summary>
    Private _ShackleData As New ClsShackleData
    Private _Loads As ClsPtLoad_Collection

    ReadOnly Property LocalStressBasisList As IEnumerable(Of String)
        Get
            Return _LocalStressBasisList
        End Get
    End Property

    Protected Overridable ReadOnly Property IsLocalStressVisible As Boolean
        Get
            Return False
        End Get
    End Property

    'Neumann ring method
    ReadOnly Property TkMin As Length
        Get
            ' Takes the smaller of the two thicknesses, for example Tki 0.5 in and Tko 0.75 in
            ' give 0.5 in.
            Return {Tki, Tko}.Min
        End Get
    End Property

    ReadOnly Property UIEntries_Builder(IncludeStiffener As Boolean, IncludeHl As Boolean, IncludeLocation As Boolean, IncludeNumberWelds As Boolean, IncludeW2 As Boolean, IncludeDisableRing As Boolean, IncludeLocalStress As Boolean) As IEnumerable(Of IEntry)
        Get
            Dim Attachment As IEntry = Nothing
            ' An AttachmentType other than "Cylinder", "Beam" or "Plate" leaves Attachment as
            ' Nothing, and it is still put into the array below.
            Select Case AttachmentType
                Case "Cylinder"
                    Attachment = AttachCylinderUI
                Case "Beam"
                    Attachment = AttachBeamUI
                Case "Plate"
                    Attachment = AttachPlateUI
            End Select
            ' The array order sets the entry order. Each optional entry carries its include flag
            ' through AddFlag, and all three local-stress entries share IncludeLocalStress.
            Return New Object() {CheekPlateButtonUI,
                                 Attachment,
                                 StiffenersUI.AddFlag(IncludeStiffener),
                                 L1, L2, Hl.AddFlag(IncludeHl),
                                 Radius, Dh,
                                 W1, W2.AddFlag(IncludeW2),
                                 T, IsFP, Twa, LocUI.AddFlag(IncludeLocation),
                                 NwUI.AddFlag(IncludeNumberWelds),
                                 DisableRingCheck.AddFlag(IncludeDisableRing),
                                 LocalStressBasisUI.AddFlag(IncludeLocalStress),
                                 AllowLocalStressOverride.AddFlag(IncludeLocalStress), AllowLocalStressUser.AddFlag(IncludeLocalStress),
                                 IsPair, IsRadial, PairSpacing, PairAngle,
                                 IsBolt, Nrow, Ncol, Srow, Scol, Erow, Ecol, BoltMaterialUI, Db, Dbh, IsSlip}.IEntries
        End Get
    End Property

    ''' <summary>
    ''' CheckOut is used only by the shackle dimensional check. All other sections write to the
    ''' local collection that is returned.
    ''' </summary>
    ReadOnly Property InputEcho(TOCLevel As Integer, LugDesc As String, ByVal CheckOut As ClsCheckOutput_Collection) As ClsOutput_Collection Implements ILugBase.InputEcho
        Get
            Dim oOut As New ClsOutput_Collection
            oOut.AddImage($"{KeyImage}", 450, HorizontalAlignment.Center)
            oOut.AddBlank()
            oOut.AddHdr(TOCLevel, $"{LugDesc}Input Parameters", $"Input Parameters {LugDesc}", "", "NEUTRAL", HorizontalAlignment.Left, PublicConst.ColorHdr, 12, General.HTMLFontStyle.Bold)
            oOut.Add(InputEchoBuilder.Standard(Me, TOCLevel + 1, "", "", "", "", True, Nothing, 12, General.HTMLFontStyle.Bold, False))
            oOut.AddBlank()
            oOut.AddHdr(TOCLevel + 1, $"{LugDesc}Design Category", $"Design Category{LugDesc.ColonFront}", "", "NEUTRAL", HorizontalAlignment.Left, Nothing, 12, General.HTMLFontStyle.Bold)
            ' Shows the category and Nd side by side, with Nd printed to one decimal place.
            oOut.AddParamDescVal2Col(CategoryUI.Header, CategoryUI.Description, Category, Unit.String, Nd.Parameter, Nd.Description, Nd.Value, Unit.None.Places1, Nothing)
            oOut.AddEntries2Col({OutPlaneFactor})
            ' The shackle input section is skipped only for the "Lug_Cylinder_Stub" Id.
            If Id.NotIn({"Lug_Cylinder_Stub"}) Then
                oOut.Add(InputEchoBuilder.Standard(Shackle, TOCLevel + 1, $"{LugDesc}Shackle", $"Shackle{LugDesc.ColonFront}", "", "", True, Nothing, 12, General.HTMLFontStyle.Bold, False))
            End If

            'material - put Eyeshot material in a temp materail and replace Fexx with UI Entry to show the right value
            Dim Temp_Stress As New Stress(Me, Html.Subscript("F", "exx"), "Weld Ultimate Stress", Nothing, Nothing, "InputEcho")
            Temp_Stress.SetDefaultValue = Stress.From.PSI(FexxValue)
            Dim Temp_Mat = Material.Clone()
            ' Puts the weld stress after the material's own user-input entries, so Fexx is listed
            ' last in the material section.
            Temp_Mat.UIEntriesOverride = Temp_Mat.UserInput.Concat(New IEntry() {Temp_Stress})

            oOut.Add(InputEchoBuilder.Standard(Temp_Mat, TOCLevel + 1, $"{LugDesc}Material", $"Material{LugDesc.ColonFront}", "", "", True, Nothing, 12, General.HTMLFontStyle.Bold, False))
            ' Each optional section appears only when UIEntries holds an entry whose Parameter
            ' equals the given string exactly.
            If UIEntriesContainsParameter("cheek") Then
                oOut.Add(InputEchoBuilder.Standard(CheekPlate, TOCLevel + 1, $"{LugDesc}Cheek Plates", $"Cheek Plates{LugDesc.ColonFront}", "", "", True, Nothing, 12, General.HTMLFontStyle.Bold, False))
            End If
            If UIEntriesContainsParameter("stiffeners") Then
                oOut.Add(InputEchoBuilder.Standard(Stiffeners, TOCLevel + 1, $"{LugDesc}Stiffeners", $"Stiffeners{LugDesc.ColonFront}", "", "", True, Nothing, 12, General.HTMLFontStyle.Bold, True))
            End If
            If UIEntriesContainsParameter("cylinder") Then
                oOut.Add(InputEchoBuilder.Standard(AttachCylinder, TOCLevel + 1, $"{LugDesc}Attachment Cylinder", $"Attachment Cylinder{LugDesc.ColonFront}", "", "", True, Nothing, 12, General.HTMLFontStyle.Bold, False))
                oOut.AddBlank()
            End If
            If UIEntriesContainsParameter("beam") Then
                oOut.AddBlank()
                oOut.AddHdr(TOCLevel + 1, $"{LugDesc}Beam Information", $"Beam Information{LugDesc.ColonFront}", "", "NEUTRAL", HorizontalAlignment.Left, Nothing, 12, General.HTMLFontStyle.Bold)
                oOut.Add(AttachBeam.InputEcho(TOCLevel + 1, False))
                oOut.AddBlank()
            End If
            ' The load table is told whether there is more than one load point.
            oOut.Add(Loads.BuildTable(TOCLevel + 1, LugDesc, LoadPoints.Count > 1, True))

#Region "Shackle Check Lift System Subprogram"
            If HasShackle Then

                ' The cache is cleared first so the section-property table reflects the current
                ' geometry and not a collection built earlier.
                ClearBackingFields()
                oOut.Add(LugSectionProperties.BuildTable(TOCLevel, LugDesc))
                oOut.AddBlank()

                ' A manual shackle still gets the section-property table but skips both the
                ' dimensional check and the capacity check.
                If Not Shackle.Manual Then
                    oOut.AddHdr(TOCLevel, $"{LugDesc}Shackle Checks", $"Shackle Checks{LugDesc.ColonFront}", "", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
                    oOut.AddBlank()
                    Dim ShackleEntry As New ClsShackleEntry
                    ' Thickness, hole diameter and radius are passed as plain inch values.
                    oOut.Add(ShackleEntry.ShackleDimensionalCheck(TOCLevel + 1, LugDesc, Shackle.Capacity, Shackle.Shackle_Model, CheekPlate, T.Inches, Dh.Inches, Radius.Inches, Shackle, CheckOut))
                    oOut.AddBlank()
                    oOut.Add(ShackleCapacityCheck(TOCLevel + 1, LugDesc))
                End If
            End If
#End Region
            Return oOut.[With]()
        End Get
    End Property

    Private Function UIEntriesContainsParameter(Parameter As String) As Boolean
        ' Matches on Parameter by exact string equality against every entry.
        Return UIEntries?.Any(Function(entry) entry.Parameter = Parameter)
    End Function

    ReadOnly Property Hole_Pt As Point3D
        Get
            ' Places the hole centre on the Y axis at L1 + L2 inches, for example L1 = 4 and L2 =
            ' 2 give (0, 6, 0).
            Return New Point3D(0, L1.Inches + (L2.Inches).Value, 0)
        End Get
    End Property

    Property Material As ClsMaterial Implements ILugBase.Material
        Get
            ' With no Eyeshot lug the getter hands back a new blank material each time, so edits
            ' made to it are not kept.
            Return If(EyeshotLug.Lug?.Material, New ClsMaterial)
        End Get
        Set(Value As ClsMaterial)
            ' With no Eyeshot lug the assigned material is dropped.
            If EyeshotLug.Lug Is Nothing Then Return

            EyeshotLug.Lug.Material = Value
        End Set
    End Property


    Property Shackle As ClsShackle
        Get
            ' The shackle belongs to the nearest ClsLug parent. Without one the getter returns
            ' Nothing and the setter does nothing.
            Dim Lug = Parents.FindParent(Of ClsLug)(Me)
            Return Lug?.Shackle

        End Get
        Set(value As ClsShackle)
            Dim Lug = Parents.FindParent(Of ClsLug)(Me)
            If Lug IsNot Nothing Then
                Lug.Shackle = value
            End If
        End Set
    End Property
    Property ShackleData As ClsShackleData
        Get
            Return _ShackleData
        End Get
        Set(value As ClsShackleData)
            _ShackleData = value
        End Set
    End Property
    ReadOnly Property ShackleSelected As ClsShackleEntry
        Get
            ' With no shackle, the lookup falls back to a fixed catalog entry.
            If Not Shackle Is Nothing Then
                ' Looks up the catalog entry by the current shackle's capacity and model.
                Return ShackleData.FindShackle(Shackle.Capacity, Shackle.Shackle_Model)
            End If
            Return ShackleData.FindShackle("12", "G-2130/S-2130")
        End Get
    End Property
    Public Function Dpin() As Length Implements ILugBase.Dpin
        Return Shackle.Dpin
    End Function

    ReadOnly Property ShackleCapacityCheck(TOCLevel As Integer, Prefix As String) As ClsOutput_Collection
        Get
            Dim Lug = Parents.FindParent(Of ClsLug)(Me)
            ' Delegates to the parent ClsLug and returns an empty collection when there is no
            ' parent or the parent returns Nothing.
            Return If(Lug?.ShackleCapacityCheck(TOCLevel, Prefix), New ClsOutput_Collection)
        End Get
    End Property

    ReadOnly Property OutPlaneFactor As Dimensionless Implements ILugBase.OutPlaneFactor
        Get
            ' Copies the Eyeshot lug's factor under this lug with the name "SideLoad", or returns
            ' a new Dimensionless when there is no Eyeshot lug.
            Return If(EyeshotLug.Lug?.OutPlaneFactor.CopyTo(Me, "SideLoad"), New Dimensionless)
        End Get
    End Property


    Property Loads As ClsPtLoad_Collection Implements ILugBase.Loads, IShackle.Loads
        Set(value As ClsPtLoad_Collection)
            _Loads = value
            ' Validation runs after the field is stored, so it sees the new collection.
            Me.Validate()
        End Set
        Get
            Return _Loads
        End Get
    End Property
    Public ReadOnly Property IsLoad As Visibility
        Get
            ' Visible when the global lift-system flag is set or when the loads report IsLoad.
            Return (PublicConst.IsLiftSys OrElse Loads.IsLoad).ToVisibility
        End Get
    End Property


    ''' <summary>
    ''' These overridable getters return the stored fields, so a derived lug can supply its own
    ''' modulus, axes and attachment lengths.
    ''' </summary>
    Overridable ReadOnly Property LineModulusRepad As ClsLineModulus Implements ILugBase.LineModulusRepad
        Get
            Return _LineModulusRepad
        End Get
    End Property
    Overridable ReadOnly Property LineModulusAttach As ClsLineModulus Implements ILugBase.LineModulusAttach
        Get
            Return _LineModulusAttach
        End Get
    End Property
    Overridable ReadOnly Property CylinderAxisBednar As Axes Implements ILugBase.CylinderAxisBednar
        Get
            Return _CylinderAxisBednar
        End Get
    End Property
    Overridable ReadOnly Property AttachAxisBednar As Axes Implements ILugBase.AttachAxisBednar
        Get
            Return _AttachAxisBednar
        End Get
    End Property
    Overridable ReadOnly Property CylinderAxisWRC As Axes Implements ILugBase.CylinderAxisWRC
        Get
            Return _CylinderAxisWRC
        End Get
    End Property
    Overridable ReadOnly Property AttachAxisWRC As Axes Implements ILugBase.AttachAxisWRC
        Get
            Return _AttachAxisWRC
        End Get
    End Property
    Overridable ReadOnly Property AttachLong As Length Implements ILugBase.AttachLong
        Get
            Return _AttachLong
        End Get
    End Property
    Overridable ReadOnly Property AttachCirc As Length Implements ILugBase.AttachCirc
        Get
            Return _AttachCirc
        End Get
    End Property
    Overridable Function DescAttach() As String Implements ILugBase.DescAttach
        ' Default description used for the local-stress section. Derived lugs can override it.
        Return "Local Stress for Lug"
    End Function

End Class

' Base for the wind standards. It holds the code key, the load and pressure collections, the FEA
' model and the dynamic mode that each derived standard fills. Derived classes supply the
' conversion basis, the pressure calculation and the cylinder shape factor. Descriptions come from
' one shared XML table, loaded once and keyed by Code_Wind. A derived Clone builds its own
' instance and then calls CloneBase to copy these shared members.
<Serializable()>
Partial Public MustInherit Class WindBase
    Inherits WPFNotificationsBaseRiser
    Implements IStackWindStandardBase

    Property CodeDesc As String Implements IStackWindStandardBase.CodeDesc

    Property Code_Wind As String Implements IStackWindStandardBase.Code_Wind

    Property WindLoads As New ClsMembJointLoad_Collection Implements IStackWindStandardBase.WindLoads
    Property WindLoadsStatic As ClsMembJointLoad_Collection Implements IStackWindStandardBase.WindLoadsStatic

    Property WindPress As New List(Of Object) Implements IStackWindStandardBase.WindPress
    Property List_qz As New List(Of Object) Implements IStackWindStandardBase.List_qz

    ''' <summary>
    ''' The initializer reads Riser when the instance is created, so FEA starts with whatever Riser
    ''' holds at that point.
    ''' </summary>
    Property FEA As New ClsRisFEA With {.Riser = Riser} Implements IStackWindStandardBase.FEA

    Overridable Property DynMode As New ClsDynMode Implements IStackWindStandardBase.DynMode

    ReadOnly Property DampCriteria As ClsDamp_Criteria
        Get
            ' This is Nothing when no stack system is loaded.
            Return GlobalValretroStack.StackSys?.DampCriteria
        End Get
    End Property

    <Extensions.NoClone()> Property RisElems As ClsRisElem_Collection Implements IStackWindStandardBase.RisElems
        Set(value As ClsRisElem_Collection)
            ' The value is stored only when FEA already has an element collection; otherwise it is
            ' dropped.
            If FEA?.RisElems IsNot Nothing Then FEA.RisElems = value
        End Set
        Get
            ' When FEA has no collection, each read returns a new empty one, so changes made to it
            ' are lost.
            Return If(FEA?.RisElems, New ClsRisElem_Collection())
        End Get
    End Property

    MustOverride ReadOnly Property Basis As ClsWindConversion Implements IStackWindStandardBase.Basis

    MustOverride Function Calc_Wind_Press(_Riser As ClsRiser, _FEA As ClsRisFEA, IsLined As Boolean, Dummy As Boolean, _DynMode As ClsDynMode) As ClsOutput_Collection Implements IStackWindStandardBase.Calc_Wind_Press

    MustOverride Function ShapeFactorCylinder(OD_ft As Double, Optional OverallHt_ft As Double = 0, Optional WindElev_ft As Double = 0) As Parameter Implements IStackWindStandardBase.ShapeFactorCylinder

    ''' <summary>
    ''' WindLoads, DynMode and FEA are cloned without null checks, so they must not be Nothing here.
    ''' WindLoadsStatic may be Nothing.
    ''' </summary>
    Sub CloneBase(ByRef NewClone As WindBase)

        With NewClone

            .Code_Wind = Code_Wind
            .CodeDesc = CodeDesc
            .Header = Header

            .WindLoads = WindLoads.Clone()
            .WindLoadsStatic = WindLoadsStatic?.Clone

            ' WindPress and List_qz are assigned, not cloned, so the original and the clone share
            ' the same list objects.
            .WindPress = WindPress

            .List_qz = List_qz

            .DynMode = DynMode.Clone

            .FEA = FEA.Clone

        End With

    End Sub

    Overloads ReadOnly Property DescriptionShort As String Implements IStackWindStandardBase.DescriptionShort
        Get
            ' Looks up the row for Code_Wind in the "Codes" table of the "Wind" data and returns
            ' an empty string when no code is set. The long description and basis use the same
            ' lookup.
            Return If(Code_Wind Is Nothing, "", XMLData.GetRow("Wind", "Codes", Code_Wind)("Short_Description"))
        End Get
    End Property

    ReadOnly Property DescriptionLong As String Implements IStackWindStandardBase.DescriptionLong
        Get
            Return If(Code_Wind Is Nothing, "", XMLData.GetRow("Wind", "Codes", Code_Wind)("Long_Description"))
        End Get
    End Property

    ReadOnly Property DescriptionBasis As String Implements IStackWindStandardBase.DescriptionBasis
        Get
            Return If(Code_Wind Is Nothing, "", XMLData.GetRow("Wind", "Codes", Code_Wind)("Basis"))
        End Get
    End Property

    ReadOnly Property InputEcho As ClsOutput_Collection Implements IStackWindStandardBase.InputEcho
        Get
            ' Echoes the inputs under a bold heading that includes the long description.
            Return InputEchoBuilder.Standard(Me, 1, "Wind Criteria", $"Wind Criteria:  {DescriptionLong}", "", "", False, Nothing, 12.0F, General.HTMLFontStyle.Bold, False)
        End Get
    End Property

    Public Overridable ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            ' By default this returns UIEntries; ClsWind_None overrides it with its single
            ' description entry.
            Return UIEntries
        End Get
    End Property
    Public Overridable ReadOnly Property UIEntries As IEnumerable(Of IEntry)
    Overridable ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Return HelpBuilders.HelpBuilder.Standard(UserInput, "", "", "", "", Nothing, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

    Public Overrides Function Edit() As Boolean
        Return Codes.Edit()
    End Function

    Public Sub New()

    End Sub

    Shared XMLData As New XMLReadMultipleFiles

    ''' <summary>
    ''' Runs once before the type is first used, so every instance shares the Wind resource tables
    ''' in XMLData.
    ''' </summary>
    Shared Sub New()

        XMLData.AddDatatables(My.Resources.Wind, "Wind", Nothing, 0)

    End Sub

    Public Overridable Function WindLoadsOutput(FEA As ClsRisFEA) As ClsOutput_Collection Implements IStackWindStandardBase.WindLoadsOutput
        ' Loads are reported against the adjusted reference elevation.
        Return WindLoads.Generate_Output(FEA, GlobalVars.RefElevs.Elev_Adj, "Wind Loads Applied to Model", "Wind loads Applied to Model", "")
    End Function

    Public Overridable Function WindLoadsStaticOutput(FEA As ClsRisFEA) As ClsOutput_Collection Implements IStackWindStandardBase.WindLoadsStaticOutput
        ' The default is an empty collection, so standards without static wind loads report
        ' nothing.
        Return New ClsOutput_Collection
    End Function
End Class

' An abstract base for fatigue standards that holds the code key, a dynamic mode, the design life
' in years, and a shared lookup of code descriptions loaded from the Fatigue resource. Derived
' classes supply UIEntries, which feed UserInput and Help, and can override FatigueStresses.
' UpdateSupportingInfo stores the riser analysis objects passed in on the instance, and CloneBase
' copies the base settings into another instance.
Imports System.Windows

<Serializable> Partial Public MustInherit Class FatigueBase
    Inherits CodeBase
    Implements IFatigueStandardBase, IUserInput
    Public Property CodeDesc As String Implements IFatigueStandardBase.CodeDesc
    Public Property Code_Fatigue As String Implements IFatigueStandardBase.Code_Fatigue
    Public Overridable Property DynMode As New ClsDynMode Implements IFatigueStandardBase.DynMode
    ''' <summary>
    ''' The design life defaults to 20 years; the setter re-runs Validate on every change.
    ''' </summary>
    Private _TyrsLife As Double = 20
    Public Property TyrsLife As Double Implements IFatigueStandardBase.TyrsLife
        Get
            Return _TyrsLife
        End Get
        Set(value As Double)
            _TyrsLife = value
            Validate()
        End Set
    End Property
    ''' <summary>
    ''' Overridable, so a derived standard can replace the life entry or its description.
    ''' </summary>
    Public Overridable Property TyrsLifeUI As New UIEntry(Me, NameOf(TyrsLife), UITypes.DoubleU, Unit.Time.Years, "Life", "The life of stack is used to estimate the number of cycles.", NameOf(TyrsLifeUI)) With {.Description = "Fatigue Life of the Stack in Years"}
    Public Shared XMLData As New XMLReadMultipleFiles
    ''' <summary>
    ''' The shared constructor loads the Fatigue resource tables once per process, and all instances
    ''' read the same XMLData.
    ''' </summary>
    Shared Sub New()
        XMLData.AddDatatables(My.Resources.Fatigue, NameOf(My.Resources.Fatigue), Nothing, 0)
    End Sub
    Public ReadOnly Property DescriptionShort As String Implements IFatigueStandardBase.DescriptionShort
        Get
            ' Code_Fatigue is the key into the "Codes" table; an unknown key gives an empty
            ' description.
            Dim row = XMLData.GetRow(NameOf(My.Resources.Fatigue), "Codes", Code_Fatigue)
            Return If(row IsNot Nothing, row("Short_Description"), "")
        End Get
    End Property
    Public ReadOnly Property DescriptionLong As String Implements IFatigueStandardBase.DescriptionLong
        Get
            Dim row = XMLData.GetRow(NameOf(My.Resources.Fatigue), "Codes", Code_Fatigue)
            Return If(row IsNot Nothing, row("Long_Description"), "")
        End Get
    End Property
    ''' <summary>
    ''' DynMode is copied with ?.Clone, so a Nothing mode stays Nothing. TyrsLife is assigned
    ''' through its property, so the clone runs Validate.
    ''' </summary>
    Sub CloneBase(ByRef NewClone As FatigueBase)
        With NewClone
            .CodeDesc = CodeDesc
            .Code_Fatigue = Code_Fatigue
            .DynMode = DynMode?.Clone
            .TyrsLife = TyrsLife
        End With
    End Sub
    Public Overridable Overloads ReadOnly Property InputEcho As ClsOutput_Collection Implements IFatigueStandardBase.InputEcho
        Get
            Return InputEchoBuilder.Standard(Me, 1, "Fatigue Criteria", $"Fatigue Criteria:  {DescriptionLong}", "", "", False, Nothing, 12, HTMLFontStyle.Bold, False)
        End Get
    End Property
    Public Overridable ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            ' UIEntries has no initializer, so UserInput is Nothing unless a derived class
            ' overrides UIEntries.
            Return UIEntries
        End Get
    End Property
    Public Overridable ReadOnly Property UIEntries As IEnumerable(Of IEntry)
    Public Overridable Overloads ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Return HelpBuilders.HelpBuilder.Standard(UserInput, "Fatigue Code: " & DescriptionShort, "", "", "", Nothing, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property
    Public Sub ValidateBase()
    End Sub
    Public Overrides Function Edit() As Boolean
        Return Codes.Edit
    End Function
    Public Overridable Function FatigueStresses(TOCLevel As Integer) As OutputResult Implements IFatigueStandardBase.FatigueStresses
        ' The base returns an empty OutputResult; standards that calculate stresses override it.
        Return New OutputResult()
    End Function
    ''' <summary>
    ''' The riser name, FEA model, primary loads, vortex dynamic mode and worst-stress collection
    ''' are kept on this instance; nothing is computed here.
    ''' </summary>
    Public Sub UpdateSupportingInfo(_RiserName As String, _FEA As ClsRisFEA, _PrimaryLoads As ClsLoadPrimary_Collection, _DynMode_Vortex As ClsDynMode, ByRef _WorstRisStresses As ClsWorstRisStress_Collection) Implements IFatigueStandardBase.UpdateSupportingInfo
        FEA = _FEA
        RiserName = _RiserName
        PrimaryLoads = _PrimaryLoads
        DynMode_Vortex = _DynMode_Vortex
        WorstRisStresses = _WorstRisStresses
    End Sub
End Class

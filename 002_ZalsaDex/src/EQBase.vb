' Abstract base for seismic code standards: it holds the selected seismic code key, the horizontal
' and vertical seismic load sets, and factors for counting live and operating loads as seismic
' mass. A shared table set is loaded once from the embedded Seismic resource. Code_Seismic is the
' key used to look up rows in the "Codes" column. The description properties and the Seismic
' property translate between that key and the text in the table. Derived classes supply UIEntries
' for input and help, and call CloneBase to copy this shared state into their clones.
<Serializable()>
Partial Public MustInherit Class EQBase
    Inherits CodeBase
    Implements IEQStandardBase
    Implements IUserInput
    ''' <summary>
    ''' Shared by every derived instance, so all of them read the same loaded tables.
    ''' </summary>
    Public Shared XMLData As XMLReadMultipleFiles = New XMLReadMultipleFiles
    Shared Sub New()
        ' Registers the resource under the name "Seismic". Every GetRow call below passes this
        ' same name as its dataset.
        XMLData.AddDatatables(My.Resources.Seismic, "Seismic", Nothing, 0)
    End Sub
    Public Property CodeDesc As String = "" Implements IEQStandardBase.CodeDesc
    Public Overridable Property SeismicLoads As ClsMembJointLoad_Collection = New ClsMembJointLoad_Collection Implements IEQStandardBase.SeismicLoads
    Public Property Code_Seismic As String Implements IEQStandardBase.Code_Seismic
    Public ReadOnly Property DampCriteria As ClsDamp_Criteria
        Get
            ' The null-conditional yields Nothing when no stack system is set, rather than
            ' throwing.
            Return GlobalValretroStack.StackSys?.DampCriteria
        End Get
    End Property
    ''' <summary>
    ''' Derived classes can reuse this text. The live and operating tooltips below add their own
    ''' guidance in front of it.
    ''' </summary>
    Protected TT_Fac As String = "Enter a factor to apply to loads specified for the consideration as seismic masses. Enter 0 to have the load not considered as a seismic mass. Enter 1 to have 100% of the load to be considered as a seismic mass. Enter between 0 and 1 to have some fractional amount of the load considered as a seismic mass."
    Private TT_Fac_Live As String = "Generally live load would not be included in seismic analysis, it is not required by IBC. " & TT_Fac
    Private TT_Fac_Oper As String = "Generally operating load would not be included in seismic analysis, except that IBC does recommend liquid loads be considered. " & TT_Fac
    Public Overridable Property Fac_Live As New Units.Dimensionless(Me, Html.Subscript("F", "live"), "Factor to apply to Live loads to be treated as Mass", TT_Fac_Live, PublicConst.Sign.UnSigned, NameOf(EQBase.Fac_Live)) Implements IEQStandardBase.Fac_Live
    Public Overridable Property Fac_Oper As New Units.Dimensionless(Me, Html.Subscript("F", "oper"), "Factor to apply to operating loads to be treated as Masses", TT_Fac_Oper, PublicConst.Sign.UnSigned, NameOf(EQBase.Fac_Oper)) Implements IEQStandardBase.Fac_Oper
    Public Overridable ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            Return UIEntries
        End Get
    End Property
    Public Overridable ReadOnly Property UIEntries As IEnumerable(Of IEntry)
    Public Overridable Overloads ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection Implements IEQStandardBase.Help
        Get
            Return HelpBuilders.HelpBuilder.Standard(UserInput, "", "", "", "", Nothing, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

    Public Overridable Property SeismicLoadsVertical As ClsMembJointLoad_Collection = New ClsMembJointLoad_Collection Implements IEQStandardBase.SeismicLoadsVertical
    ''' <summary>
    ''' The derived class creates the clone first, then calls this to fill it. Load collections are
    ''' cloned, not shared. The factors copy only their values into the clone's own Dimensionless
    ''' objects, which were built with the clone as owner. CloneCodeBase runs last to copy the
    ''' CodeBase state.
    ''' </summary>
    Public Sub CloneBase(NewClone As EQBase)
        With NewClone
            .Code_Seismic = Code_Seismic
            .CodeDesc = CodeDesc
            .Header = Header
            .SeismicLoads = SeismicLoads.Clone
            .SeismicLoadsVertical = SeismicLoadsVertical.Clone
            .Fac_Live.Value = Fac_Live.Value
            .Fac_Oper.Value = Fac_Oper.Value

            CloneCodeBase(NewClone)
        End With
    End Sub
    Public ReadOnly Property DescriptionShort As String Implements IEQStandardBase.DescriptionShort
        Get
            ' Only this property guards a missing code. The long description, basis and Seismic
            ' getters pass Code_Seismic to GetRow without a check.
            If Code_Seismic Is Nothing Then
                Return ""
            Else
                Dim row = XMLData.GetRow("Seismic", "Codes", Code_Seismic)
                Return CStr(row("Short_Description"))
            End If
        End Get
    End Property
    Public ReadOnly Property DescriptionLong As String Implements IEQStandardBase.DescriptionLong
        Get
            Dim row = XMLData.GetRow("Seismic", "Codes", Code_Seismic)
            Return CStr(row("Long_Description"))
        End Get
    End Property
    Public ReadOnly Property DescriptionBasis As String Implements IEQStandardBase.DescriptionBasis
        Get
            Dim row = XMLData.GetRow("Seismic", "Codes", Code_Seismic)
            Return CStr(row("Basis"))
        End Get
    End Property
    Public Property Seismic As String Implements IEQStandardBase.Seismic
        Get
            Dim row = XMLData.GetRow("Seismic", "Codes", Code_Seismic)
            Return CStr(row("Short_Description"))
        End Get
        Set(value As String)
            ' This is the reverse lookup: it finds the row whose Short_Description matches and
            ' stores that row's Codes value. Reading Seismic afterwards goes back through
            ' Code_Seismic to the same description.
            Dim row = XMLData.GetRow("Seismic", "Short_Description", value)

            Code_Seismic = CStr(row("Codes"))
        End Set
    End Property
    Public Overridable ReadOnly Property InputEcho As ClsOutput_Collection Implements IEQStandardBase.InputEcho
        Get
            ' The echo heading shows the long description, so a Code_Seismic value must already be
            ' set.
            Dim strSeismic = DescriptionLong
            Return InputEchoBuilder.Standard(Me, 1, "Seismic Criteria", $"Seismic Criteria:  {strSeismic}", "", "", False, Nothing, 12.0F, General.HTMLFontStyle.Bold, False)
        End Get
    End Property

    Public Overrides Function Edit() As Boolean

        Return Me.Codes.Edit

    End Function
End Class

Imports ZalsaDex
Imports System.Windows

''' <summary>
''' Risk types
''' </summary>

<Serializable>
Public Class RiskType
    Implements IGridImageSelectionItem
    ''' <summary>
    ''' Gets or sets the name.
    ''' </summary>
    Public Property Name As String
    ''' <summary>
    ''' Gets or sets the tool tip.
    ''' </summary>
    Public Property ToolTip As String
    ''' <summary>
    ''' Each subclass constructor builds this from its own Name and ToolTip. It supplies the text,
    ''' tooltip and image of the selectable tile.
    ''' </summary>
    Public Property GridSelectItem As GridSelectImageSettings Implements IGridImageSelectionItem.GridSelectItem
End Class

''' <summary>
''' Risk Category I
''' </summary>
<Serializable>
Public Class RiskTypeI
    Inherits RiskType
    ''' <summary>
    ''' Initializes a new instance of the <see cref="RiskTypeI"/> class.
    ''' </summary>
    Public Sub New()
        ' UpdateSelectedItem matches on Name, and the help header "Risk Category I" is built from
        ' it.
        Name = "I"
        ' HelpRisk also writes this text as the help body, so a wording change shows in both the
        ' tooltip and the help.
        ToolTip = MultiLine(" - Represent a low risk to human life in the event of failure.")
        ' The .ToolTip initializer reads the ToolTip property set just above. ToolTip must
        ' therefore be assigned before this object is built, or the tile tooltip is Nothing.
        GridSelectItem = New GridSelectImageSettings With {
            .Text = "I (Low Risk)",
            .ToolTip = ToolTip,
            .ImageSource = "/Resources/General/Wizard/Category/CatI.png"
        }
    End Sub
End Class

''' <summary>
''' Risk Category II
''' </summary>
<Serializable>
Public Class RiskTypeII
    Inherits RiskType
    ''' <summary>
    ''' Initializes a new instance of the <see cref="RiskTypeII"/> class.
    ''' </summary>
    Public Sub New()
        Name = "II"
        ToolTip = MultiLine(" - All buildings and other structures except those listed in Risk Categories I, III and IV.")
        GridSelectItem = New GridSelectImageSettings With {
            .Text = "II (Normal Risk)",
            .ToolTip = ToolTip,
            .ImageSource = "/Resources/General/Wizard/Category/CatII.png"
        }
    End Sub
End Class

''' <summary>
''' Risk Category III
''' </summary>
<Serializable>
Public Class RiskTypeIII
    Inherits RiskType
    ''' <summary>
    ''' Initializes a new instance of the <see cref="RiskTypeIII"/> class.
    ''' </summary>
    Public Sub New()
        Name = "III"
        ToolTip = MultiLine(
            " - Failure could pose a substantial risk to human life.",
            " ",
            " - Not included in Risk Category IV, with potential to cause a substantial economic impact and/or mass disruption of day-to-day civilian life in the event of failure",
            " ",
            " - Not included in Risk Category IV (Including, but not limited to, facilities that manufacture, process, handle, store, use, or dispose of such substances as hazardous waste, or explosives) containing toxic or explosive substances where their quantity exceeds a threshold quantity established by the authority having jurisdiction and is sufficient to pose a threat to the public if released."
        )
        GridSelectItem = New GridSelectImageSettings With {
            .Text = "III (High Risk)",
            .ToolTip = ToolTip,
            .ImageSource = "/Resources/General/Wizard/Category/CatIII.png"
        }
    End Sub
End Class

''' <summary>
''' Risk Category IV
''' </summary>
<Serializable>
Public Class RiskTypeIV
    Inherits RiskType
    ''' <summary>
    ''' Initializes a new instance of the <see cref="RiskTypeIV"/> class.
    ''' </summary>
    Public Sub New()
        Name = "IV"
        ToolTip = MultiLine(
            " - Designated as essential facilities.",
            " ",
            " - Failure of which could pose a substantial hazard to the community.",
            " ",
            " - (Including, but not limited to, facilities that manufacture, process, handle, store, use, or dispose of such substances as hazardous fuels, hazardous chemicals, or  hazardous waste) containing sufficient quantities of highly toxic substances where the quantity exceeds a threshold quantity established by the authority having jurisdiction to be dangerous to the public if released and is sufficient to pose a threat to the public if released.",
            " ",
            " - Required to maintain the functionality of other Risk Category IV structures."
        )
        GridSelectItem = New GridSelectImageSettings With {
            .Text = "IV (Essential)",
            .ToolTip = ToolTip,
            .ImageSource = "/Resources/General/Wizard/Category/CatIV.png"
        }
    End Sub
End Class

''' <summary>
''' The risk types
''' </summary>
<Serializable>
Public Class RiskTypes
    Inherits SelectionBase(Of RiskType)

    ''' <summary>
    ''' Updates the currently selected risk.
    ''' </summary>
    ''' <param name="name">The name.</param>
    Public Overrides Sub UpdateSelectedItem(name As String)
        ' When no item matches, CurrentItem stays unchanged. The loop does not stop at a match, so
        ' if two items shared a name the last one would win.
        For Each Risk In Items
            If Risk.Name = name Then CurrentItem = Risk
        Next
    End Sub

    ''' <summary>
    ''' These same instances are both the selectable items and the ones HelpRisk reads, so help and
    ''' selector always show identical text.
    ''' </summary>
    Private ReadOnly RiskI = New RiskTypeI
    Private ReadOnly RiskII = New RiskTypeII
    Private ReadOnly RiskIII = New RiskTypeIII
    Private ReadOnly RiskIV = New RiskTypeIV

    ''' <summary>
    ''' The Add order sets each item's index and its place in the selector. The default below is
    ''' picked by index, so reordering these calls changes the default category.
    ''' </summary>
    Public Sub New()
        ButtonHeaderText = "Risk"
        Add(RiskI)
        Add(RiskII)
        Add(RiskIII)
        Add(RiskIV)
        'set default
        CurrentItem = Item(2)
    End Sub

    ''' <summary>
    ''' Each category becomes a header, its tooltip lines and one blank line. All four use the same
    ''' TOCLevel, so they sit as siblings in the contents.
    ''' </summary>
    Private Function HelpRisk(TOCLevel As Integer, Risk As RiskType) As ClsOutput_Collection
        Dim output As New ClsOutput_Collection
        Dim HeaderText = $"Risk Category {Risk.Name}"

        output.AddHdr(TOCLevel, HeaderText, HeaderText)
        output.AddLineMulti(Risk.ToolTip)
        output.AddBlank()

        Return output
    End Function

    ''' <summary>
    ''' Gets the help.
    ''' </summary>
    ''' <param name="TOCLevel">The toc level.</param>
    ''' <returns>ClsOutput_Collection.</returns>
    Default Public ReadOnly Property Help(TOCLevel As Integer, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection
        Get
            Return New ClsOutput_Collection From {
                HelpRisk(TOCLevel, RiskI),
                HelpRisk(TOCLevel, RiskII),
                HelpRisk(TOCLevel, RiskIII),
                HelpRisk(TOCLevel, RiskIV)
            }.With()
        End Get
    End Property
End Class

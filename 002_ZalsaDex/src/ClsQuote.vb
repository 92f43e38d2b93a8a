''' <summary>
''' Holds the quote header text. Each String property has a UIString wrapper that reads and writes
''' it by property name.
''' </summary>
<Serializable()> Public Class ClsQuote
    Inherits WPFNotificationsBase
    Implements IUserInput

    ''' <summary> Quote Number. This appears on reports and quotes.
    '''</summary>
    Public Property QuoteNo As String
    ''' <summary> Quote Number. This appears on reports and quotes.
    '''</summary>
    Public Property QuoteNoUI As UIString
    ''' <summary>
    ''' Person Requesting the Quotation from Valretro. This appears in the quotation header.
    ''' </summary>
    Public Property QuoteBy As String
    ''' <summary>
    ''' Person Requesting the Quotation from Valretro. This appears in the quotation header.
    ''' </summary>
    Public Property QuoteByUI As UIString
    ''' <summary>
    ''' Client or Company requesting the quote that is sent to Valretro. This appears on the quotation.
    ''' </summary>
    Public Property Client As String
    ''' <summary>
    ''' Client or Company requesting the quote that is sent to Valretro. This appears on the quotation.
    ''' </summary>
    Public Property ClientUI As UIString
    ''' <summary>
    ''' Provide a description for the project. This appears on the quotation.
    ''' </summary>
    Public Property Project As String
    ''' <summary>
    ''' Provide a description for the project. This appears on the quotation.
    ''' </summary>
    Public Property ProjectUI As UIString

    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            ' The wrappers are returned in this fixed order, and Help passes this same sequence to
            ' the help builder.
            Return {QuoteNoUI, QuoteByUI, ClientUI, ProjectUI}
        End Get
    End Property

    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Return HelpBuilders.HelpBuilder.Standard(Me.UserInput, $"Quote Information", "Quote Information", "", $"Enter the Quote information needed for the Valretro Quotation of TMD or Damping Pad.",
                                        Nothing, TOCLevel, HeaderTextHorizontalAlignment)

        End Get
    End Property

    Public Sub New()

        ' NameOf keeps the wrapper bound to the property if it is renamed. The last argument is
        ' passed explicitly because CallerMemberName here would give the constructor's name.
        QuoteNoUI = New UIString(Me, NameOf(QuoteNo), "", $"Enter the quotation number which will be included on the quote.", NameOf(QuoteNoUI)) With {.Description = "Quote Number"}
        QuoteByUI = New UIString(Me, NameOf(QuoteBy), "", $"Enter the persons name who is responsible for generating the quotation.", NameOf(QuoteByUI)) With {.Description = "Quoted By"}
        ClientUI = New UIString(Me, NameOf(Client), "", $"The client or company name that is requesting the quotation.", NameOf(ClientUI)) With {.Description = "Client Name"}
        ProjectUI = New UIString(Me, NameOf(Project), "", "Provide a description for the project.", NameOf(ProjectUI)) With {.Description = "Project Description"}

        ' Empty strings match the "" default given to LineIO, so a new quote starts with the same
        ' values as that default.
        QuoteNo = ""
        QuoteBy = ""
        Client = ""
        Project = ""
    End Sub

    Public Overrides Sub FileIO(prefix As String)
        ' With prefix "Job." the keys become "Job.Quote.QtNo", "Job.Quote.QtBy" and so on. The key
        ' strings identify the saved values, so keep them stable.
        prefix = prefix & $"Quote."

        ValretroFileIO.LineIO(prefix & "QtNo", QuoteNo, "")
        ValretroFileIO.LineIO(prefix & "QtBy", QuoteBy, "")
        ValretroFileIO.LineIO(prefix & "Client", Client, "")
        ValretroFileIO.LineIO(prefix & "Project", Project, "")

    End Sub

End Class

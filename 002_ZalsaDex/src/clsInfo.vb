' Holds two groups of report-header data: the company doing the calculations, kept across runs in
' application settings, and the client and job details for one project, moved through
' ValretroFileIO under a caller-supplied key prefix. ClsCompanyInfo loads its fields from the
' settings when a saved name exists. Otherwise it reads an older Company.ini once and writes the
' result into the settings. It reruns Validate whenever the name, first address line, city or
' state changes. ClsProjectInfo.Generate_Output takes a ClsCompanyInfo and lays the header out as
' two columns split at character 45, with company details, the date or the designer on the left
' and client, project number, location and description on the right.
Imports System.Windows
Imports System.Windows.Media

''' <summary>
''' This stores the company information data typicall for the software user
''' </summary>
''' <remarks></remarks>    
<Serializable>
Public Class ClsCompanyInfo
    Inherits WPFNotificationsBase
    Implements IUserInput
    ''' <summary>
    ''' Settings behind the company fields, all in one category with empty-string defaults. They are
    ''' Shared, so every instance reads and writes the same stored values, and SaveCompanyInfo from
    ''' any instance overwrites what the others saved.
    ''' </summary>
    Private Structure CompanyInformation
        Shared ReadOnly Category As String = "CompanyInformation"
        Public Shared ReadOnly Name As Setting = New Setting(Category, "Name", "")
        Public Shared ReadOnly Address1 As Setting = New Setting(Category, "Address1", "")
        Public Shared ReadOnly Address2 As Setting = New Setting(Category, "Address2", "")
        Public Shared ReadOnly Address3 As Setting = New Setting(Category, "Address3", "")

        Public Shared ReadOnly City As Setting = New Setting(Category, "City", "")
        Public Shared ReadOnly State As Setting = New Setting(Category, "State", "")

        Public Shared ReadOnly ZIP As Setting = New Setting(Category, "ZIP", "")

        ''' <summary>
        ''' LOGOPath has no UI entry. It only moves between the settings, the old ini file and the
        ''' private LogoPath property.
        ''' </summary>
        Public Shared ReadOnly LOGOPath As Setting = New Setting(Category, "LOGOPath", "")

    End Structure


#Region "Properties"
    'Dim Company' Name 
    Private _CompanyName As String = ""
    ''' <summary>
    ''' Gets or sets the Company Name
    ''' </summary>
    ''' <value>The _ Company _ Name.</value>
    ''' <returns>The _ Company _ Name.</returns>
    ''' <remarks></remarks>
    Public Property CompanyName As String
        Get
            Return _CompanyName
        End Get
        Set(value As String)
            _CompanyName = value
            ' Validate clears and rebuilds every message. The name, address 1, city and state
            ' setters each call it, so the messages follow the current values of those four
            ' fields.
            Validate()
        End Set
    End Property
    ''' <summary>
    ''' The second argument repeats the property name, and Validate uses the same text as its error
    ''' key. Keep all three in step when renaming.
    ''' </summary>
    Public Property CompanyNameUI As UIString = New UIString(Me, "CompanyName", "Company Name", "The intent Is To enter the company name performing the calculations, this will be included In the output header.  The company information On this screen Is saved globally And will be used Each time this application Is launched.", "CompanyNameUI") With {.Description = "Company Name"}
    'Dim Company' Address 1
    Private _CompanyAddress1 As String = ""
    ''' <summary>
    '''  Gets or sets a line of the address for the company that is using the software to perform their calculations.
    ''' </summary>
    ''' <value>The company address1.</value>
    ''' <returns>The company address1.</returns>
    ''' <remarks></remarks>
    Public Property CompanyAddress1 As String
        Get
            Return _CompanyAddress1
        End Get
        Set(value As String)
            _CompanyAddress1 = value
            Validate()
        End Set
    End Property
    Public Property CompanyAddress1UI As UIString = New UIString(Me, "CompanyAddress1", "Company Address Line 1", "The intent Is To enter the company address line 1 For the company that Is performing the calculations, this will be included In the output header.", "CompanyAddress1UI") With {.Description = "Company Address Line 1"}
    'Dim Company' Address 2
    ''' <summary>
    '''  Gets or sets a line of the address for the company that is using the software to perform their calculations.
    ''' </summary>
    ''' <value>The company address2.</value>
    ''' <returns>The company address2.</returns>
    ''' <remarks></remarks>
    Public Property CompanyAddress2 As String = ""
    Public Property CompanyAddress2UI As UIString = New UIString(Me, "CompanyAddress2", "Company Address Line 2", "The intent Is To enter the company address line 2 For the company that Is performing the calculations, this will be included In the output header.", "CompanyAddress2UI") With {.Description = "Company Address Line 2"}
    ''' <summary>
    '''  Gets or sets a line of the address for the company that is using the software to perform their calculations.
    ''' </summary>
    ''' <value>The company address3.</value>
    ''' <returns>The company address3.</returns>
    ''' <remarks></remarks>
    Public Property CompanyAddress3 As String = ""
    Public Property CompanyAddress3UI As UIString = New UIString(Me, "CompanyAddress3", "Company Address Line 3", "The intent Is To enter the company address line 2 For the company that Is performing the calculations, this will be included In the output header.", "CompanyAddress3UI") With {.Description = "Company Address Line 3"}
    'Dim Company' City 
    Private _CompanyCity As String = ""

    ''' <summary>
    ''' Gets or sets the Company City.
    ''' </summary>
    ''' <value>The _ Company _ City.</value>
    ''' <returns>The _ Company _ City.</returns>
    ''' <remarks></remarks>
    Public Property CompanyCity As String
        Get
            Return _CompanyCity
        End Get
        Set(value As String)
            _CompanyCity = value
            ' City and state are validated on set because a blank value only raises a warning, not
            ' an error.
            Validate()
        End Set
    End Property
    Public Property CompanyCityUI As UIString = New UIString(Me, "CompanyCity", "City", "The intent Is To enter the company city For the company that Is performing the calculations, this will be included In the output header.", "CompanyCityUI") With {.Description = "City"}
    'Dim Company' State 
    Private _CompanyState As String = ""
    ''' <summary>
    ''' Gets or sets the Company State.
    ''' </summary>
    ''' <value>The _ Company _ State.</value>
    ''' <returns>The _ Company _ State.</returns>
    ''' <remarks></remarks>
    Public Property CompanyState As String
        Get
            Return _CompanyState
        End Get
        Set(value As String)
            _CompanyState = value
            Validate()
        End Set
    End Property
    Public Property CompanyStateUI As UIString = New UIString(Me, "CompanyState", "State", "The intent Is To enter the company state For the company that Is performing the calculations, this will be included In the output header.", "CompanyStateUI") With {.Description = "State"}
    'Dim Company' Zip 
    ''' <summary>
    ''' Gets or sets the Company ZIP.
    ''' </summary>
    ''' <value>The _ Company _ ZIP.</value>
    ''' <returns>The _ Company _ ZIP.</returns>
    ''' <remarks></remarks>
    Public Property CompanyZip As String = ""
    Public Property CompanyZipUI As UIString = New UIString(Me, "CompanyZip", "Zip/Postal Code", "The intent Is To enter the company zip code For the company that Is performing the calculations, this will be included In the output header.", "CompanyZipUI") With {.Description = "Zip/Postal Code"}
#End Region

#Region "Methods"

    ''' <summary>
    ''' overrides for validate, check to enter valid information
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Validate()
        ' Label that groups these messages. It is a different string from the settings category
        ' used by CompanyInformation.
        Dim category As String = "Company Info"
        ' Clearing first means each call starts from nothing. A field that was blank and is now
        ' filled loses its old message instead of keeping a stale one.
        ClearErrorsAll()

        If IsBlank(CompanyName) Then AddError("CompanyName", "Must have a company name entered.", category)
        If IsBlank(CompanyAddress1) Then AddWarning("CompanyAddress1", "Typically at least the first line of address is specified.", category)
        If IsBlank(CompanyCity) Then AddWarning("CompanyCity", "Recommend that the City is entered so that the output looks complete.", category)
        If IsBlank(CompanyState) Then AddWarning("CompanyState", "Recommend that the State is entered so that the output looks complete.", category)
    End Sub

    ''' <summary>
    '''  Required input for IUserInput
    ''' </summary>
    ''' <value>The user input.</value>
    ''' <returns>The user input.</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            ' Returns the seven entries in this fixed order. Help passes the same sequence to
            ' HelpBuilder, so the help lists the fields in this order too.
            Return {CompanyNameUI, CompanyAddress1UI, CompanyAddress2UI, CompanyAddress3UI, CompanyCityUI, CompanyStateUI, CompanyZipUI}
        End Get
    End Property

    ''' <summary>
    '''  Gets a help object containing an output object. This automatically collects all the help text from all UserInput fields.
    ''' </summary>
    ''' <value>The help.</value>
    ''' <returns>The help.</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            ' The per-field help text comes from the UIString entries in UserInput. The fixed
            ' strings here add the section text and the introduction, and TOCLevel and alignment
            ' are passed through unchanged.
            Return HelpBuilders.HelpBuilder.Standard(UserInput, "Company Information", "Company Information", "", "Enter the information for the company performing the calculations.  This is saved globally and will be used each time the software is opened.  If this data is changed, it will be changed for all subsequent calculations.  It is included in the header of the output report. ", Nothing, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property
    ''' <summary>
    ''' Private and without a UI entry. It is filled only from the settings or from the old ini
    ''' file, and SaveCompanyInfo writes it back.
    ''' </summary>
    Private Property LogoPath As String
    Public Sub New()
        ' A saved name setting is taken as the sign that the settings already hold company data.
        ' Without it, the legacy Company.ini is read once, and SaveCompanyInfo then writes those
        ' values, or the empty defaults if the read failed, into the settings.
        If ClsCompanyInfo.CompanyInformation.Name.Exists Then
            LoadComapnyInfo()
        Else
            OldFileIOReadOnly()
            SaveCompanyInfo()
        End If

    End Sub
    Private Sub LoadComapnyInfo()
        ' Each assignment goes through the property setter. The name, address 1, city and state
        ' lines each rerun Validate, so once the last of them runs the messages match the loaded
        ' values.
        CompanyName = ClsCompanyInfo.CompanyInformation.Name
        CompanyAddress1 = ClsCompanyInfo.CompanyInformation.Address1
        CompanyAddress2 = ClsCompanyInfo.CompanyInformation.Address2
        CompanyAddress3 = ClsCompanyInfo.CompanyInformation.Address3
        CompanyCity = ClsCompanyInfo.CompanyInformation.City
        CompanyState = ClsCompanyInfo.CompanyInformation.State
        CompanyZip = ClsCompanyInfo.CompanyInformation.ZIP
        LogoPath = ClsCompanyInfo.CompanyInformation.LOGOPath
    End Sub

    ''' <summary>
    '''  Saves the company info to a configuration file.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SaveCompanyInfo()
        ' Copies all eight fields, including the private LogoPath, into the shared settings. A
        ' single SaveXML call then writes them out.
        ClsCompanyInfo.CompanyInformation.Name.Value = CompanyName
        ClsCompanyInfo.CompanyInformation.Address1.Value = CompanyAddress1
        ClsCompanyInfo.CompanyInformation.Address2.Value = CompanyAddress2
        ClsCompanyInfo.CompanyInformation.Address3.Value = CompanyAddress3
        ClsCompanyInfo.CompanyInformation.City.Value = CompanyCity
        ClsCompanyInfo.CompanyInformation.State.Value = CompanyState
        ClsCompanyInfo.CompanyInformation.ZIP.Value = CompanyZip
        ClsCompanyInfo.CompanyInformation.LOGOPath.Value = LogoPath
        Settings.SaveXML()
    End Sub

    ''' <summary>
    ''' Legacy reader for the old ini layout. Each field is paired with a key built from the
    ''' COMPANYINFO. prefix, and those key names must match the ones in the old file.
    ''' </summary>
    Private Sub FileIOReadOnly()
        ' Set before any LineIO call, so these calls run in read mode rather than in whatever mode
        ' earlier file work left behind.
        ValretroFileIO.ReadOrWrite = "READ"
        Dim Prefix As String = "COMPANYINFO."

        ValretroFileIO.LineIO(Prefix & "NUM", 1, 0)

        ValretroFileIO.LineIO(Prefix & "COMPANYNAME", CompanyName, "")

        ValretroFileIO.LineIO(Prefix & "COMPANYADDRESS1", CompanyAddress1, "")
        ValretroFileIO.LineIO(Prefix & "COMPANYADDRESS2", CompanyAddress2, "")
        ValretroFileIO.LineIO(Prefix & "COMPANYADDRESS3", CompanyAddress3, "")

        ValretroFileIO.LineIO(Prefix & "COMPANYCITY", CompanyCity, "")
        ValretroFileIO.LineIO(Prefix & "COMPANYSTATE", CompanyState, "")

        ValretroFileIO.LineIO(Prefix & "COMPANYZIP", CompanyZip, "")

        ValretroFileIO.LineIO(Prefix & "LOGOPATH", LogoPath, "")

    End Sub

    ''' <summary>
    '''  file io the old way
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub OldFileIOReadOnly()
        ' Any failure, such as a missing or unreadable Company.ini, is swallowed and the fields
        ' keep their current values. The constructor still calls SaveCompanyInfo afterwards.
        Try
            ' Resolves the legacy file name through the application info helper. The file is
            ' loaded first so that the keyed reads in FileIOReadOnly have data to work on.
            Dim CompanyInfoString As String = Valretro_ApplicationInfo.AppInfo("Company.ini")
            ValretroFileIO.ReadFile(CompanyInfoString, False)
            Me.FileIOReadOnly()

        Catch ex As Exception


        End Try
    End Sub
    ''' <summary>
    ''' Opens the edit dialog for this object. Only when the dialog returns True is the company data
    ''' held by MiscInfo.CompanyInfo saved and True returned. A cancelled dialog saves nothing and
    ''' returns False.
    ''' </summary>
    Public Overrides Function Edit() As Boolean


        If WPFUserInput.Edit(Me, "Company Information",
                             "Parameters", "Description", "Input", "Units", False, True, True, False, 200, True, Nothing) = True Then
            MiscInfo.CompanyInfo.SaveCompanyInfo()
            Return True
        Else
            Return False
        End If

    End Function

#End Region
End Class

#Region "Project Information"

''' <summary>
''' Project information shown in the header of the output report
''' </summary>
''' <remarks></remarks>
<System.Serializable()>
Public Class ClsProjectInfo
    Inherits WPFNotificationsBase
    Implements IUserInput


    ''' <summary>
    ''' ClientName also controls the layout. When it is not blank, Generate_Output adds the Prepared
    ''' For heading and a Client entry in the right column.
    ''' </summary>
    Public Property ClientName As String = ""
    Public Property ClientNameUI As UIString = New UIString(Me, "ClientName", "Client Name", "Enter the client name for the project associated with these calculations.  This is included in the output report header.", "ClientNameUI") With {.Description = "Client Name"}
    Public Property ProjectNumber As String = ""
    Public Property ProjectNumberUI As UIString = New UIString(Me, "ProjectNumber", "Project Number", "Enter the project number or reference number for the project associated with these calculations.  This is included in the output report header.", "ProjectNumberUI") With {.Description = "Project Number"}

    Private _ProjectDescription As String = ""
    Public Property ProjectDescription As String
        Get
            Return _ProjectDescription
        End Get
        Set(value As String)
            ' Caps the stored description at 45 characters, the width the header gives each
            ' column. For example, a 50-character value keeps its first 45 characters, and 45 or
            ' fewer are stored unchanged.
            value = If(value.Length > 45, value.Substring(0, 45), value)
            _ProjectDescription = value
        End Set
    End Property
    Public Property ProjectDescriptionUI As UIString = New UIString(Me, "ProjectDescription", "Project Description", "Enter a description of the project which will be included in the output report header.", "ProjectDescriptionUI") With {.Description = "Project Description"}
    Public Property ProjectLocation As String = ""
    Public Property ProjectLocationUI As UIString = New UIString(Me, "ProjectLocation", "Project Location", "Enter the location for the project which will be included in the output header.", "ProjectLocationUI") With {.Description = "Project Location"}
    Public Property Designer As String = ""
    Public Property DesignerUI As UIString = New UIString(Me, "Designer", "Designer Name", "Enter the name of the person or company responsible for generating these calculations and designing the stack.  This wil be included in the header of the output.", "DesignerUI") With {.Description = "Designer Name"}

    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            ' Five entries in this fixed order. This class has no Validate of its own, so blank
            ' project fields raise no messages here.
            Return {ClientNameUI, ProjectNumberUI, ProjectDescriptionUI, ProjectLocationUI, DesignerUI}
        End Get
    End Property

    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Return HelpBuilders.HelpBuilder.Standard(UserInput, "Project Information", "Project Information", "", "The project information is shown on the header of the output report.", Nothing, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property
    ''' <summary>
    ''' Fields keep their empty-string initializers. Nothing is loaded from settings, unlike in
    ''' ClsCompanyInfo.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Appends PROJECTINFO. to the caller's prefix, so a prefix of "JOB." gives keys such as
    ''' "JOB.PROJECTINFO.PROJECTNUMBER". No ReadOrWrite mode is set here, so the direction is
    ''' whatever the caller last set on ValretroFileIO.
    ''' </summary>
    Public Overrides Sub FileIO(prefix As String)
        prefix &= "PROJECTINFO."
        ValretroFileIO.LineIO(prefix & "PROJECTNUMBER", ProjectNumber, "")
        ValretroFileIO.LineIO(prefix & "PROJECTDESCRIPTION", ProjectDescription, "")
        ValretroFileIO.LineIO(prefix & "PROJECTLOCATION", ProjectLocation, "")
        ValretroFileIO.LineIO(prefix & "CLIENTNAME", ClientName, "")
        ValretroFileIO.LineIO(prefix & "DESIGNER", Designer, "")
    End Sub
    ''' <summary>
    ''' Returns the padding that moves the next text to column characters. Length 20 with 45 gives
    ''' 25 spaces. A text longer than the column still gets one space so the two columns stay apart,
    ''' but a text of exactly 45 characters gets none.
    ''' </summary>
    Private Function TabSpaces(length As Integer, characters As Integer) As String
        Dim dif As Integer = characters - length

        If dif < 0 Then Return " "
        Return Space(dif)
    End Function
    ''' <summary>
    ''' Builds the header as up to eight lines. Each line is a left, company-side text padded to 45
    ''' characters plus an optional right, project-side text, and a line is added only when its
    ''' combined text is not blank.
    ''' </summary>
    Public Function Generate_Output(companyInfo As ClsCompanyInfo) As ClsOutput_Collection


        Dim Output As ClsOutput_Collection = New ClsOutput_Collection
        ' These flags let the date and the designer each fill a left slot at most once. A slot
        ' with no address text takes the date first and takes the designer only after the date has
        ' been used.
        Dim Designer_Print As Boolean = False
        Dim Date_Print As Boolean = False
        Dim leftString As String = ""
        Dim RightString As String
        ' commaString holds City, State and ZIP joined with ", ". When it is still non-blank at a
        ' later step, that text has already been placed. midTab parks it so the step shows
        ' something else and can then restore it.
        Dim commaString As String = ""
        Dim midTab As String = ""
        ValretroLog.ValretroLogAppend("clsProjectInfo.GenerateOutput start", False)
        ' A missing company object is replaced by a new ClsCompanyInfo, whose constructor loads
        ' the saved company settings.
        If companyInfo Is Nothing Then companyInfo = New ClsCompanyInfo
        Dim output_string As String
        'create the General header line
        Dim General_Header As String = "Calculations Prepared by:"
        Dim PO_Header As String = ""

        If (Not String.IsNullOrWhiteSpace(ClientName)) Then
            PO_Header = "Calculations Prepared For:"
        End If

        'output the general or both header line
        If Not String.IsNullOrWhiteSpace(PO_Header) Then
            ' General_Header is 25 characters long, so Space(20) starts the Prepared For heading
            ' at character 45, in line with the right-column text below it.
            output_string = General_Header.Trim() & Space(45 - General_Header.Length) & PO_Header.Trim()
        Else
            output_string = General_Header.Trim()
        End If

        'output the line with the header lines "Calculations....."
        If Not String.IsNullOrWhiteSpace(output_string) Then Output.AddLine(output_string, Colors.Blue, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)

        'output the company and Project name
        If (Not String.IsNullOrWhiteSpace(ClientName)) Then
            ' With no company name, the client entry starts at the left edge instead of being
            ' padded over to the right column.
            If (companyInfo.CompanyName.Trim() = "") Then
                output_string = "Client: " & vbTab & "  " & ClientName.Trim()
            Else
                output_string = companyInfo.CompanyName.Trim() & TabSpaces(companyInfo.CompanyName.Trim.Length, 45) & "Client: " & vbTab & "  " & ClientName.Trim()
            End If
        Else
            ' With no client, only the company name goes on this line, and the line is skipped if
            ' the name is blank too.
            output_string = companyInfo.CompanyName.Trim()
        End If
        If (Not String.IsNullOrWhiteSpace(output_string)) Then Output.AddLine(output_string, Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)

        'first line of company address, if blank then add analysis date
        If (Not String.IsNullOrWhiteSpace(companyInfo.CompanyAddress1)) Then
            ' The left text of line three is the first non-blank address line. Address 2 or 3
            ' lands here only when the lines before it are blank.
            leftString = companyInfo.CompanyAddress1.Trim
        Else
            If (Not String.IsNullOrWhiteSpace(companyInfo.CompanyAddress2)) Then
                leftString = companyInfo.CompanyAddress2.Trim
            Else
                If (Not String.IsNullOrWhiteSpace(companyInfo.CompanyAddress3)) Then
                    leftString = companyInfo.CompanyAddress3.Trim()
                Else
                    ' With no address lines at all, City, State and ZIP are joined here, for
                    ' example Town, ST and 12345 give "Town, ST, 12345". A blank city is skipped
                    ' because the next part replaces the empty text.
                    If companyInfo.CompanyCity IsNot Nothing Then
                        If String.IsNullOrWhiteSpace(commaString) Then
                            commaString = companyInfo.CompanyCity.Trim
                        Else
                            commaString &= ", " + companyInfo.CompanyCity.Trim
                        End If
                    End If
                    If companyInfo.CompanyState IsNot Nothing Then
                        If String.IsNullOrWhiteSpace(commaString) Then
                            commaString = companyInfo.CompanyState.Trim
                        Else
                            commaString &= ", " + companyInfo.CompanyState.Trim
                        End If
                    End If

                    If companyInfo.CompanyZip IsNot Nothing Then
                        If String.IsNullOrWhiteSpace(commaString) Then
                            commaString = companyInfo.CompanyZip.Trim
                        Else
                            commaString &= ", " + companyInfo.CompanyZip.Trim
                        End If
                    End If

                    If Not String.IsNullOrWhiteSpace(commaString) Then
                        leftString = commaString.Trim()
                    Else
                        ' No address and no City/State/ZIP leaves this slot to the date, which is
                        ' then marked as used.
                        If Not Date_Print Then
                            leftString = "Date: " & DateTime.Now.ToString("MMM dd, yyyy")
                            Date_Print = True
                        Else
                            If Not String.IsNullOrWhiteSpace(Designer) Then
                                If Not Designer_Print Then
                                    leftString = "Designer: " & Designer.Trim()
                                    Designer_Print = True
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
        ' output string with company information
        If (Not String.IsNullOrWhiteSpace(ProjectNumber)) Then
            ' The project number fills the right column of line three.
            output_string = leftString.Trim() & TabSpaces(leftString.Length, 45) & "Project #: " & vbTab & "  " & ProjectNumber.Trim
        Else
            output_string = leftString.Trim
        End If

        ' Reset so that text from this line cannot carry into the next when the next step assigns
        ' no left text.
        leftString = ""
        If (Not String.IsNullOrWhiteSpace(output_string)) Then Output.AddLine(output_string, Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)

        ' Line four shows address 2, else address 3, else the City/State/ZIP text if it has not
        ' been placed yet.
        If (Not String.IsNullOrWhiteSpace(companyInfo.CompanyAddress2)) Then
            leftString = companyInfo.CompanyAddress2.Trim
        Else
            If (Not String.IsNullOrWhiteSpace(companyInfo.CompanyAddress3)) Then
                leftString = companyInfo.CompanyAddress3.Trim()
            Else
                If String.IsNullOrWhiteSpace(commaString) Then
                    If companyInfo.CompanyCity IsNot Nothing Then
                        If String.IsNullOrWhiteSpace(commaString) Then
                            commaString = companyInfo.CompanyCity.Trim
                        Else
                            commaString = commaString.Trim & ", " + companyInfo.CompanyCity.Trim
                        End If
                    End If
                    If companyInfo.CompanyState IsNot Nothing Then
                        If String.IsNullOrWhiteSpace(commaString) Then
                            commaString = companyInfo.CompanyState.Trim
                        Else
                            commaString &= ", " + companyInfo.CompanyState.Trim
                        End If
                    End If

                    If companyInfo.CompanyZip IsNot Nothing Then
                        If String.IsNullOrWhiteSpace(commaString) Then
                            commaString = companyInfo.CompanyZip.Trim
                        Else
                            commaString = commaString.Trim & ", " + companyInfo.CompanyZip.Trim
                        End If
                    End If
                Else
                    ' City/State/ZIP already went on line three, so it is parked in midTab and
                    ' commaString is cleared. The line then falls through to the date or the
                    ' designer instead of repeating it.
                    midTab = commaString
                    commaString = ""

                End If

                If Not String.IsNullOrWhiteSpace(commaString) Then
                    leftString = commaString.Trim()
                Else
                    If Not Date_Print Then
                        leftString = "Date: " & DateTime.Now.ToString("MMM dd, yyyy")
                        Date_Print = True
                    Else
                        If Not String.IsNullOrWhiteSpace(Designer) Then
                            If Not Designer_Print Then
                                leftString = "Designer: " & Designer.Trim()
                                Designer_Print = True
                            End If
                        End If
                    End If
                End If

                ' Restores the parked text so later steps still see commaString as non-blank,
                ' which means already placed.
                If Not String.IsNullOrWhiteSpace(midTab) Then
                    commaString = midTab.Trim
                End If
            End If
        End If
        ' The project location fills the right column of line four.
        If (Not String.IsNullOrWhiteSpace(ProjectLocation)) Then
            output_string = leftString.Trim() & TabSpaces(leftString.Trim.Length, 45) & "Location: " & vbTab & "  " & ProjectLocation.Trim
        Else
            output_string = leftString.Trim
        End If
        leftString = ""

        If (Not String.IsNullOrWhiteSpace(output_string)) Then Output.AddLine(output_string, Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)

        ' A Nothing description is turned into an empty one through the setter, so the Length read
        ' below and the later Substring have a string to work on. length is taken before any
        ' trimming.
        If ProjectDescription Is Nothing Then
            ProjectDescription = ""
        End If
        Dim length As Integer = ProjectDescription.Length

        ' Line five makes the same choice starting from address 3. Its left text sits beside the
        ' Description: label.
        If (Not String.IsNullOrWhiteSpace(companyInfo.CompanyAddress3)) Then
            leftString = companyInfo.CompanyAddress3.Trim()
        Else
            If String.IsNullOrWhiteSpace(commaString) Then
                If companyInfo.CompanyCity IsNot Nothing Then
                    If String.IsNullOrWhiteSpace(commaString) Then
                        commaString = companyInfo.CompanyCity.Trim
                    Else
                        commaString = commaString.Trim & ", " + companyInfo.CompanyCity.Trim
                    End If
                End If
                ValretroLog.ValretroLogAppend("clsProjectInfo.GenerateOutput CompanyState", False)
                If companyInfo.CompanyState IsNot Nothing Then
                    If String.IsNullOrWhiteSpace(commaString) Then
                        commaString = companyInfo.CompanyState.Trim
                    Else
                        commaString = commaString.Trim & ", " + companyInfo.CompanyState.Trim
                    End If
                End If

                If companyInfo.CompanyZip IsNot Nothing Then
                    If String.IsNullOrWhiteSpace(commaString) Then
                        commaString = companyInfo.CompanyZip.Trim
                    Else
                        commaString = commaString.Trim & ", " + companyInfo.CompanyZip.Trim
                    End If
                End If
            Else
                ' Already placed on an earlier line, so it is parked and restored below, as on
                ' line four.
                midTab = commaString.Trim
                commaString = ""

            End If

            If Not String.IsNullOrWhiteSpace(commaString) Then
                leftString = commaString.Trim()
            Else
                If Not Date_Print Then
                    leftString = "Date: " & DateTime.Now.ToString("MMM dd, yyyy")
                    Date_Print = True
                Else
                    If Not String.IsNullOrWhiteSpace(Designer) Then
                        If Not Designer_Print Then
                            leftString = "Designer: " & Designer.Trim()
                            Designer_Print = True
                        End If
                    End If
                End If
            End If

            If Not String.IsNullOrWhiteSpace(midTab) Then
                commaString = midTab.Trim
            End If
        End If
        If (Not String.IsNullOrWhiteSpace(ProjectDescription)) Then
            ' With no left text, the label starts at the left edge rather than being padded.
            If leftString.Trim() <> "" Then
                output_string = leftString.Trim() & TabSpaces(leftString.Trim.Length, 45) & "Description: "
            Else
                output_string = "Description: "
            End If
        Else
            output_string = leftString.Trim
        End If
        leftString = ""
        If (Not String.IsNullOrWhiteSpace(output_string)) Then Output.AddLine(output_string, Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)

        ' Line six checks no address line. It shows City/State/ZIP if not yet placed, else the
        ' date or the designer.
        If String.IsNullOrWhiteSpace(commaString) Then
            If companyInfo.CompanyCity IsNot Nothing Then
                If String.IsNullOrWhiteSpace(commaString) Then
                    commaString = companyInfo.CompanyCity.Trim
                Else
                    commaString = commaString.Trim & ", " + companyInfo.CompanyCity.Trim
                End If
            End If
            If companyInfo.CompanyState IsNot Nothing Then
                If String.IsNullOrWhiteSpace(commaString) Then
                    commaString = companyInfo.CompanyState.Trim
                Else
                    commaString = commaString.Trim & ", " + companyInfo.CompanyState.Trim
                End If
            End If

            If companyInfo.CompanyZip IsNot Nothing Then
                If String.IsNullOrWhiteSpace(commaString) Then
                    commaString = companyInfo.CompanyZip.Trim
                Else
                    commaString = commaString.Trim & ", " + companyInfo.CompanyZip.Trim
                End If
            End If
        Else
            ' Example with only address 1 and Town, ST, 12345 filled. Line three shows address 1
            ' and line four builds and shows the town text. Line five parks it and shows the date,
            ' line six parks it again and shows the designer, and line seven has nothing left to
            ' add.
            midTab = commaString.Trim
            commaString = ""

        End If

        If Not String.IsNullOrWhiteSpace(commaString) Then
            leftString = commaString.Trim()
        Else
            If Not Date_Print Then
                leftString = "Date: " & DateTime.Now.ToString("MMM dd, yyyy")
                Date_Print = True
            Else
                If Not String.IsNullOrWhiteSpace(Designer) Then
                    If Not Designer_Print Then
                        leftString = "Designer: " & Designer.Trim()
                        Designer_Print = True
                    End If
                End If
            End If
        End If

        ' Under 45 characters, the stored description is used whole. Otherwise the trimmed text is
        ' cut to 45. Because the setter already limits it to 45, the second branch handles exactly
        ' 45 characters, for example 45 with a trailing space gives 44.
        If length < 45 Then
            RightString = ProjectDescription.Substring(0, length)
        Else
            RightString = ProjectDescription.Trim.Substring(0, Math.Min(45, ProjectDescription.Trim.Length))
        End If
        If Not String.IsNullOrWhiteSpace(midTab) Then
            commaString = midTab.Trim
        End If

        ' The description text sits in the right column under the Description: label from the line
        ' before.
        If (Not String.IsNullOrWhiteSpace(RightString)) Then
            If leftString.Trim() <> "" Then
                output_string = leftString.Trim() & TabSpaces(leftString.Trim.Length, 45) & RightString.Trim
            Else
                output_string = RightString.Trim
            End If
        Else
            output_string = leftString.Trim
        End If
        ' RightString is cleared here and never reassigned, so the lines that follow carry only
        ' left text.
        leftString = ""
        RightString = ""
        If (Not String.IsNullOrWhiteSpace(output_string)) Then Output.AddLine(output_string, Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)


        'output product
        If Not Date_Print Then
            ' Line seven shows the date if no earlier slot took it, else the designer if it has
            ' not been shown. Date_Print is not set here because no later step checks it.
            leftString = "Date: " & DateTime.Now.ToString("MMM dd, yyyy")
        Else
            If Not String.IsNullOrWhiteSpace(Designer) Then
                If Not Designer_Print Then
                    leftString = "Designer: " & Designer.Trim()
                    Designer_Print = True
                End If
            End If
        End If

        If (Not String.IsNullOrWhiteSpace(RightString)) Then
            output_string = leftString.Trim() & TabSpaces(leftString.Trim.Length, 45) & RightString.Trim
        Else
            output_string = leftString.Trim
        End If
        ' Reset so that the final line starts empty and is skipped unless the condition below
        ' fills it.
        leftString = ""

        RightString = ""
        If (Not String.IsNullOrWhiteSpace(output_string)) Then Output.AddLine(output_string, Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)

        ' Line eight adds the designer only when all three address lines and City/State/ZIP filled
        ' the earlier slots and the designer has not appeared yet. In that case line seven was
        ' taken by the date.
        If (Not String.IsNullOrWhiteSpace(companyInfo.CompanyAddress1)) AndAlso
            (Not String.IsNullOrWhiteSpace(companyInfo.CompanyAddress2)) AndAlso
            (Not String.IsNullOrWhiteSpace(companyInfo.CompanyAddress3)) AndAlso
            (Not String.IsNullOrWhiteSpace(commaString)) AndAlso
            Not Designer_Print AndAlso
        (Not String.IsNullOrWhiteSpace(Designer)) Then


            If (Not String.IsNullOrWhiteSpace(Designer)) Then
                If Not Designer_Print Then
                    leftString = "Designer: " & Designer.Trim()
                End If
            End If
        End If

        'output the product/designer line
        If (Not String.IsNullOrWhiteSpace(RightString)) Then
            output_string = leftString.Trim() & TabSpaces(leftString.Trim.Length, 45) & RightString.Trim()
        Else
            output_string = leftString.Trim()
        End If
        If (Not String.IsNullOrWhiteSpace(output_string)) Then Output.AddLine(output_string, Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)

        ' The collection holds only the non-blank lines, in top-to-bottom order.
        Return Output
    End Function

    Public Overrides Function Edit() As Boolean
        ' Returns the dialog result directly. Unlike the company edit, nothing is saved here.
        Return WPFUserInput.Edit(Me, "Project Information", "Parameters", "Description", "Input", "Units", False, True, True, False, 200, True, Nothing)

    End Function
End Class

#End Region

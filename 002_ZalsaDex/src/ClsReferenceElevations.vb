' Stores site reference data: grade elevation, distance from grade to the structure's base, the
' height up to which the structure counts as shielded from wind, and whether site (plant)
' elevations are used. The base offset from Elev_Adj is pushed into the Shared ReferenceElevation
' whenever one of its three inputs is set, so it can be read without an instance, and the last
' instance to set a value wins. The other members turn these values into help text, report rows
' and shielding checks, and FileIO persists the four inputs.
Imports System.Windows
Imports System.Windows.Media

<Serializable>
Public Class ClsReferenceElevations
    Inherits WPFNotificationsBase

    'Purpose:   This is a class containing values for all stacks (Base_Dist, Plant Elev).
    '           All stacks in ValretroStack should use the same reference elevations

    'Properties
    Public Shared Property ReferenceElevation As Double        ' The adjusted elevation is stored as a shared variable  '

    ''' <summary>
    ''' Setting Base_Dist, Grade_Elev or Plant_Elevs recalculates ReferenceElevation; setting
    ''' Encl_Elev does not, since Elev_Adj ignores it.
    ''' </summary>
    Public Property Base_Dist As Double
        Set(value As Double)
            _baseDist = value
            ReferenceElevation = Elev_Adj()   'Adjust reference elevation when value changes
        End Set
        Get
            Return _baseDist
        End Get
    End Property

    Private _baseDist As Double

    ''' <summary>
    ''' Shielded compares elevations against this value, and ShieldNote prints it as the top of the
    ''' shielded band.
    ''' </summary>
    Public Property Encl_Elev As Double

    Public Property Grade_Elev As Double
        Set(value As Double)
            _gradeElev = value
            ReferenceElevation = Elev_Adj()  'Adjust reference elevation when value changes
        End Set
        Get
            Return _gradeElev
        End Get
    End Property

    Private _gradeElev As Double

    ''' <summary>
    ''' While False, Elev_Adj returns 0 whatever Grade_Elev and Base_Dist hold, so
    ''' ReferenceElevation becomes 0.
    ''' </summary>
    Public Property Plant_Elevs As Boolean
        Set(value As Boolean)
            _plantElevs = value
            ReferenceElevation = Elev_Adj()  'Adjust reference elevation when value changes
        End Set
        Get
            Return _plantElevs
        End Get
    End Property

    Private _plantElevs As Boolean

    Public ReadOnly Property Description As String
        Get
            ' Computed from Elev_Adj on each read, not from the stored shared value.
            Return $"Bottom of Stack: {Unit.Length.Ft_m_Flex.SendStrToForm(Elev_Adj())}"
        End Get
    End Property

    Public ReadOnly Property HelpGrade As String
        Get
            Return "The reference elevation used to define grade.  For example, if grade is 100 ft, then enter that value here.  It won't affect wind calculations but it will adjust elevations (if Site Elevations are used), by adding 100 ft to all elevations displayed."
        End Get
    End Property

    Public ReadOnly Property HelpDistFromGrade As String
        Get
            Return "Distance used to adjust the wind pressures and structure elevations (if Plant Elev's are selected).  For example, if a chimney were mounted to the roof of a building, then you would enter the roof elevation here, so that the wind pressures account for the higher elevations."
        End Get
    End Property

    Public ReadOnly Property HelpSiteElevations As String
        Get
            Return "Often a specific job site will have their own reference elevation for grade, such as 100 ft or some arbitrary value.  Selecting the 'Site Elevations' option will display all elevations using this site elevation criteria.  The bottom of structure using site elevations will be 'Grade Elevation' + 'Distance from Grade to Bottom of Structure'.  For example, if grade is 100 ft, and distance from Grade to Bottom of Structure is 10 ft, then the Site Elevation for bottom of structure is 110 ft.  When Site elevations are selected, these are the elevations that are used on each individual input window as well when entering data."
        End Get
    End Property

    Public ReadOnly Property HelpAbsElevations As String
        Get
            Return "Absolute Elevations will always set the bottom of the structure as 0.  This can make it easier to enter data on the various input screens, since the bottom of stack is always 0.  Entering another grade elevation will not have any impact on the bottom of stack elevation.  THe Distance from Grade to Bottom of stack distance will affect the relative height of the stack used for wind calculations; however, it will not have any impact on the bottom of structure being 0."
        End Get
    End Property

    Public ReadOnly Property HelpLengthShielded As String
        Get
            Return "When a lower portion of the chimney is shielded from wind, that length is entered in this field.  For example, if a Chimney penetrated the roof of a building then the difference between the roof elevation and bottom of stack would be entered which indicates that bottom X length of stack is not exposed to wind loadings."
        End Get
    End Property

    ''' <summary>
    ''' Builds the help page in a fixed order: header, introduction, diagram, then one titled
    ''' section per input reusing the Help strings above.
    ''' </summary>
    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection
        Get

            Dim Output As New ClsOutput_Collection

            With Output
                .AddHdr(TOCLevel, "Reference Elevations", "Reference Elevations Help", , , HeaderTextHorizontalAlignment)

                .AddBlank()
                .AddLineMulti("Most stacks are modelled with the base of the stack being at zero; however, there are instances where it is desirable to use a reference elevation for a job specific site.  The reference elevation entries give the designer the flexibility to specify a reference elevtion system for their stack.")
                .AddBlank()

                .AddLineMulti("If the stack is supported on another structure then the 'Distance from Grade to Bottom of Structure' should be specified, since this will elevate the stack and ensure that the wind gust factors are calculated correctly given that the stack is elevated. ")
                .AddBlank()

                .AddLineMulti("When the lower portion of a stack is shielded from wind, such as inside a building, then this can be specified on this input screen as well.")
                .AddBlank()

                .AddImage("ReferenceElevations", 250, HorizontalAlignment.Left)

                .AddBlank()
                .AddLine("Grade Elevation", Colors.Blue, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
                .AddLineMulti(HelpGrade)

                .AddBlank()
                .AddLine("Distance from Grade to Bottom of Structure", Colors.Blue, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
                .AddLineMulti(HelpDistFromGrade)

                .AddBlank()
                .AddLine("Site Elevations", Colors.Blue, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
                .AddLineMulti(HelpSiteElevations)

                .AddBlank()
                .AddLine("Absolute Elevations", Colors.Blue, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
                .AddLineMulti(HelpAbsElevations)

                .AddBlank()
                .AddLine("Length of Structure Shielded from Wind", Colors.Blue, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
                .AddLineMulti(HelpLengthShielded)

                .AddBlank()
            End With

            Return Output
        End Get
    End Property

    ''' <summary>
    ''' Assigns through the properties, so constructing an instance also resets the shared
    ''' ReferenceElevation to 0.
    ''' </summary>
    Sub New()
        Base_Dist = 0
        Encl_Elev = 0
        Grade_Elev = 0
        Plant_Elevs = False
    End Sub

    Public Overrides Function Edit() As Boolean
        Return WPFRefElevs.Edit()
    End Function

    Public Overrides Sub FileIO(prefix As String)
        prefix = prefix & "RefElevs."
        ' Only when writing with lift extraction on, Base_Dist is raised by LiftExtraction.Bottom
        ' before it is written. The assignment goes through the setter, so the in-memory Base_Dist
        ' and ReferenceElevation keep the raised value afterwards.
        If ReadOrWrite = "WRITE" And LiftExtraction.Extract Then Base_Dist = Base_Dist + LiftExtraction.Bottom   'Ensure that correct Base_Dist is written

        ' Each key is the caller's prefix plus "RefElevs." plus the property name.
        LineIO(prefix & "Base_Dist", Base_Dist)
        LineIO(prefix & "Encl_Elev", Encl_Elev)
        LineIO(prefix & "Grade_Elev", Grade_Elev)
        LineIO(prefix & "Plant_Elevs", Plant_Elevs)
    End Sub

    Public Sub Clear()
        Base_Dist = 0
        Encl_Elev = 0
        Grade_Elev = 0
        Plant_Elevs = False
    End Sub

    ''' <summary>
    ''' With Plant_Elevs True, Grade_Elev 100 and Base_Dist 10, the result is 110. With Plant_Elevs
    ''' False it is 0 whatever the other inputs hold.
    ''' </summary>
    Public Function Elev_Adj() As Double
        If Plant_Elevs Then
            Return Grade_Elev + Base_Dist
        Else
            Return 0
        End If
    End Function

    Public Function Elev_Adj_Note() As String
        ' The note always formats 0, even when Elev_Adj is non-zero.
        Return "All elevations are entered based upon the bottom of the structure being at Elevation " &
            Unit.Elevation.Flex3.SendStrToForm(0)
    End Function

    Public Function Shielded(elevation As Double) As Boolean
        ' Encl_Elev is the only limit here; Grade_Elev, Base_Dist and Plant_Elevs play no part, so
        ' the elevation passed in must be on the same basis as Encl_Elev.
        Return ElevLessOrMatch(elevation, Encl_Elev)
    End Function

    Public Function ShieldNote(header As String, elevation As Double) As String
        Dim top = Unit.Length.Ft_m_3places.SendStrToForm(Encl_Elev)
        Dim bottom = Unit.Length.Ft_m_3places.SendStrToForm(elevation)

        ' Encl_Elev is printed as the top of the band and the caller's elevation as its bottom.
        Return $"Shielded from Wind (100%): {header} between {top} and {bottom}."

    End Function

    Public Function Generate_Output() As ClsOutput_Collection
        Dim output = New ClsOutput_Collection
        ' The third row is Elev_Adj, so it shows 0 when site elevations are off even if Grade_Elev
        ' and Base_Dist are set; Encl_Elev is not reported.
        output.Add("Grade_Elev", "Elevation of Grade", Grade_Elev, "ENGLISH", Unit.Length.Ft_m_3places)
        output.Add("Base_Dist", "Distance from Grade to base of Structure (Used for Kz Calc's)", Base_Dist, "ENGLISH", Unit.Length.Ft_m_3places)
        output.Add("Base_Elev", "Elevation at the base of the structure", Elev_Adj(), "ENGLISH", Unit.Length.Ft_m_3places)
        Return output
    End Function

End Class

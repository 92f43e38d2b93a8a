' Holds the NBCC 2010 seismic inputs (spectral accelerations, importance factor, site class, Rd,
' Ro) and turns them into lateral loads on a finite-element model. Each input setter re-runs
' Validate, and the constructor, Clone and FileIO keep the same default values (IE 1.3, site class
' D, Rd and Ro 1). Calculations is the entry point. It stores the model in FEA, reads the
' first-mode period, and asks UseSimplified whether the static force procedure applies. It then
' builds base shear V from S(T), Calc_Mv, IE and the cylinder weights, and spreads V minus the top
' force Ft over those members by Wx*hx. Calc_Fa and Calc_Fv supply the site coefficients that S
' and UseSimplified depend on.
Imports System.Windows
Imports System.Windows.Media
Imports ZalsaDex.Reports.Add
Imports ZalsaDex.General.ClsOutput_Collection
Imports ZalsaDex.Reports.Templates

<Serializable()> Public Class EQ_NBCC10
    Inherits EQBase
    Implements ISeismicStandard

    ''' <summary>
    ''' Backing fields for the four inputs whose setters trigger Validate; they are assigned only
    ''' through those properties outside this declaration block.
    ''' </summary>
    Private _IE As Double
    Private _SiteClass As String
    Private _Rd As Double
    Private _Ro As Double
    ''' <summary>
    ''' Multi-line help texts, built in the constructor and handed to the IE and site-class UI
    ''' entries.
    ''' </summary>
    Private TT_IE As String
    Private TT_Site As String

    Public Overridable Property Title As String
    Public Overridable Property TitleUI As UIEntry

    Public Overridable Property SA_02 As Units.Dimensionless
    Public Overridable Property SA_05 As Units.Dimensionless
    Public Overridable Property SA_10 As Units.Dimensionless
    Public Overridable Property SA_20 As Units.Dimensionless

    ''' <summary>
    ''' Every setter in this group stores the value and then calls Validate, so errors and change
    ''' notifications are refreshed on each assignment, including those made by the constructor and
    ''' by Clone.
    ''' </summary>
    Property IE() As Double
        Get
            Return Me._IE
        End Get
        Set(ByVal value As Double)
            Me._IE = value
            Me.Validate()
        End Set
    End Property
    Property IEUI As UIEntry
    Property SiteClass() As String
        Get
            Return Me._SiteClass
        End Get
        Set(ByVal value As String)
            Me._SiteClass = value
            Me.Validate()
        End Set
    End Property

    ''' <summary>
    ''' A new list is returned on each read; the site-class drop-down binds to it by property name
    ''' through BindItemSource.
    ''' </summary>
    ReadOnly Property SiteClassList() As List(Of String)
        Get
            Return New List(Of String) From {"A", "B", "C", "D", "E", "F"}
        End Get
    End Property
    Property SiteClassUI As UIDropDown

    Property Rd() As Double
        Get
            Return Me._Rd
        End Get
        Set(ByVal value As Double)
            Me._Rd = value
            Me.Validate()
        End Set
    End Property
    Property RdUI As UIEntry

    Property Ro() As Double
        Get
            Return Me._Ro
        End Get
        Set(ByVal value As Double)
            Me._Ro = value
            Me.Validate()
        End Set
    End Property
    Property RoUI As UIEntry

    Property FileIOHeader As String

    ''' <summary>
    ''' The UI entries and spectral-acceleration objects are created before the defaults are
    ''' assigned, so the Validate calls fired by the IE, SiteClass, Rd and Ro setters find them
    ''' already built.
    ''' </summary>
    Sub New()
        Title = "Standard: NBCC 2010"
        TitleUI = New UIEntry(Me, NameOf(Title), PublicConst.UITypes.Title, PublicUnits.Unit.String, Title, "National Building Code of Canada 2010", "TitleUI") With {.Description = Title}
        SA_02 = New Units.Dimensionless(Me, $"S{Html.Subscript("a")}(0.2)", "Spectral Response Acceleration at 0.2 Sec Period", $"Values for Spectral response accelerations can be found in NBCC Table C-3 for various locations throughout Canada.", PublicConst.Sign.UnSigned, NameOf(SA_02))
        SA_05 = New Units.Dimensionless(Me, $"S{Html.Subscript("a")}(0.5)", "Spectral Response Acceleration at 0.5 Sec Period", $"Values for Spectral response accelerations can be found in NBCC Table C-2 for various locations throughout Canada.", PublicConst.Sign.UnSigned, NameOf(SA_05))
        SA_10 = New Units.Dimensionless(Me, $"S{Html.Subscript("a")}(1.0)", "Spectral Response Acceleration at 1.0 Sec Period", $"Values for Spectral response accelerations can be found in NBCC Table C-2 for various locations throughout Canada.", PublicConst.Sign.UnSigned, NameOf(SA_10))
        SA_20 = New Units.Dimensionless(Me, $"S{Html.Subscript("a")}(2.0)", "Spectral Response Acceleration at 2.0 Sec Period", $"Values for Spectral response accelerations can be found in NBCC Table C-2 for various locations throughout Canada.", PublicConst.Sign.UnSigned, NameOf(SA_20))
        TT_IE = ValretroFunctions.MultiLine({
        "Importance factors per Table 4.1.8.5:",
    "   ",
    "Importance Category",
    "-------------------",
    "Low            IE = 0.8",
    "Normal         IE = 1.0",
    "High           IE = 1.3",
    "Post_Disaster  IE = 1.5",
    "",
    "If unknown Recommend using 1.3"})
        IEUI = New UIEntry(Me, NameOf(IE), PublicConst.UITypes.DoubleU, PublicUnits.Unit.None.Places3, Html.Subscript("I", "E"), TT_IE, "IEUI") With {.Description = "Importance Factor for Earthquake Loads and Effects"}
        TT_Site = ValretroFunctions.MultiLine({
        "Site Classification for Seismic Site Response per Table 4.1.8.4.A:",
    " ",
    "Site Class" & "  ",
    "--------------------",
    "A = Hard Rock",
    "B = Rock",
    "C = Very Dense Soil and Soft Rock",
    "D = Stiff Soil",
    "E = Soft Soil",
    "F = Other Soils"})
        ' The drop-down is tied to SiteClass for its value and to SiteClassList for its choices,
        ' both by property name.
        SiteClassUI = New UIDropDown(Me, NameOf(SiteClass), NameOf(SiteClass), TT_Site, "SiteClassUI") With {.Description = $"Site Classification for Seismic Site Response [{Ref.Tbl} 4.1.8.4.A]", .BindItemSource = NameOf(SiteClassList)}
        RdUI = New UIEntry(Me, NameOf(Rd), PublicConst.UITypes.DoubleU, PublicUnits.Unit.None.Places2, Html.Subscript("R", "d"),
                              "SFRS Ductility-Related Force Modification Factor Rd from Table 4.1.8.9:" & "Recommend using Rd = 1," & " 'Other' Cold-Formed SFRS(s) not defined elsewhere", "RdUI") With {.Description = $"SFRS Ductility-Related Force Mod Factor [{Ref.Tbl} 4.1.8.9]"}
        RoUI = New UIEntry(Me, NameOf(Ro), PublicConst.UITypes.DoubleU, PublicUnits.Unit.None.Places2, Html.Subscript("R", "o"), "SFRS Overstrength-Related Force Modification Factor Ro from Table 4.1.8.9:" & "Recommend using Ro = 1," & " 'Other' Cold-Formed SFRS(s) not defined elsewhere", "RoUI") With {.Description = $"SFRS Overstrength-Related Force Mod Factor [{Ref.Tbl} 4.1.8.9]"}

        ' These defaults match the fallback values used in FileIO, so a fresh object and one
        ' loaded without these keys carry the same inputs.
        IE = 1.3
        SiteClass = "D"
        Rd = 1
        Ro = 1
        ' Code_Seismic, Header and FileIOHeader are set last, so the Validate runs triggered by
        ' the four setters above still see the base class's Header value.
        Code_Seismic = "Code_Seismic_NBCC10"    'unique identifier for the code
        Header = "Seismic NBCC 2010"
        FileIOHeader = "NBCC10"
    End Sub
#Region "Screen UI"
    ''' <summary>
    ''' Mixes this class's inputs with the base class's Fac_Live and Fac_Oper entries in a single
    ''' array.
    ''' </summary>
    Public Overrides ReadOnly Property UIEntries() As IEnumerable(Of IEntry)
        Get
            Return New IEntry() {TitleUI, SA_02, SA_05, SA_10, SA_20, IEUI, SiteClassUI, RdUI, RoUI, Fac_Live, Fac_Oper}
        End Get
    End Property

    Public Overrides Sub Validate()
        ' Errors are cleared first so each run reports only the current state. IE must then lie in
        ' 0.8 to 1.5 inclusive, each spectral acceleration must be strictly above zero, and Rd and
        ' Ro must equal 1.
        Me.ClearErrorsAll()

        '(4.1.8.5) Importance Factor
        Me.ValueMeets(NameOf(IE), IE, ">=", 0.8, PublicUnits.Unit.None.Places3,
                                       Me.Header, "", True, True, 0.01)
        Me.ValueMeets(NameOf(IE), IE, "<=", 1.5, PublicUnits.Unit.None.Places3,
                                       Me.Header, "", False, True, 0.01)

        'Table C-2 and C-3 -- Spectral Acceleration
        SA_02?.Places5.ValueMeets(">", 0, "", True, False, 0.00001)
        ' The null-conditional calls let Validate run even if a spectral-acceleration object has
        ' not been created yet.
        SA_05?.Places5.ValueMeets(">", 0, "", True, False, 0.00001)
        SA_10?.Places5.ValueMeets(">", 0, "", True, False, 0.00001)
        SA_20?.Places5.ValueMeets(">", 0, "", True, False, 0.00001)

        'Rd, Ro = 1 for other SFRS systems - Table 4.1.8.9
        Me.ValueMeets(NameOf(Rd), Rd, "=", 1, PublicUnits.Unit.None.Places3,
                                       Me.Header, "", True, True, 0.01)
        Me.ValueMeets(NameOf(Ro), Ro, "=", 1, PublicUnits.Unit.None.Places3,
                                       Me.Header, "", True, True, 0.01)

        ' One notification for all properties follows the checks, so the screen picks up every
        ' error state at once.
        Me.RaisePropertyChangedAll() 'notify all of the updates
    End Sub
#End Region
    ''' <summary>
    ''' Only the Value of each spectral-acceleration object is copied, so the clone keeps the
    ''' objects its own constructor built for itself. The IE, SiteClass, Rd and Ro setters
    ''' re-validate the copy, and CloneBase then copies the base-class state.
    ''' </summary>
    Function Clone() As EQ_NBCC10
        Dim newEQ As New EQ_NBCC10
        newEQ.Title = Title
        newEQ.SA_02.Value = SA_02.Value
        newEQ.SA_05.Value = SA_05.Value
        newEQ.SA_10.Value = SA_10.Value
        newEQ.SA_20.Value = SA_20.Value
        newEQ.SiteClass = SiteClass
        newEQ.IE = IE
        newEQ.Rd = Rd
        newEQ.Ro = Ro
        Me.CloneBase(newEQ)
        Return newEQ
    End Function
    ''' <summary>
    ''' Each key is the caller's prefix followed by "NBCC10." and the input name, so two standards
    ''' written under one prefix do not share keys.
    ''' </summary>
    Public Overrides Sub FileIO(ByVal prefix As String) Implements ISeismicStandard.FileIO
        prefix = prefix & FileIOHeader & "."
        'things needed to develop V
        SA_02.Places5.LineIO(prefix & NameOf(SA_02), 0)
        ' The spectral accelerations go through their 5-place views. The trailing values for IE,
        ' SITECLASS, Rd and Ro equal the constructor defaults, and the two factors use 0.6.
        SA_05.Places5.LineIO(prefix & NameOf(SA_05), 0)
        SA_10.Places5.LineIO(prefix & NameOf(SA_10), 0)
        SA_20.Places5.LineIO(prefix & NameOf(SA_20), 0)
        ValretroFileIO.LineIO(prefix & "IE", IE, 1.3)
        ValretroFileIO.LineIO(prefix & "SITECLASS", SiteClass, "D")
        ValretroFileIO.LineIO(prefix & "Rd", Rd, 1)
        ValretroFileIO.LineIO(prefix & "Ro", Ro, 1)

        Fac_Live.Places5.LineIO(prefix & "FAC_LIVE", 0.6)
        Fac_Oper.Places5.LineIO(prefix & "FAC_OPER", 0.6)
    End Sub

    ''' <summary>
    ''' Site coefficient Fa, found by site class and Sa(0.2) at 5 places. Each class is flat outside
    ''' its range and linear between the listed breakpoints. For example, class D with Sa(0.2) = 0.4
    ''' lies between 0.25 and 0.5, so it falls 0.6 of the way from 1.3 to 1.2, giving 1.24.
    ''' </summary>
    Private Function Calc_Fa(Optional Output As ClsOutput_Collection = Nothing) As Double
        '4.1.8.4.B -- Based upon Sa(0.2)
        Dim _temp As Double
        If SiteClass = "A" Then
            If SA_02.Places5 <= 0.5 Then
                _temp = 0.7
            ElseIf SA_02.Places5 >= 0.75 Then
                _temp = 0.8
            Else
                _temp = ValretroFunctions.Interpolate_LinLin(0.5, SA_02.Places5.Value, 0.75, 0.7, 0.8, True)
            End If
        ElseIf SiteClass = "B" Then
            If SA_02.Places5 <= 0.5 Then
                _temp = 0.8
            ElseIf SA_02.Places5 >= 1.0 Then
                _temp = 1.0
            ElseIf SA_02.Places5 > 0.5 And SA_02.Places5 < 0.75 Then
                _temp = ValretroFunctions.Interpolate_LinLin(0.5, SA_02.Places5.Value, 0.75, 0.8, 0.9, True)
            Else
                _temp = ValretroFunctions.Interpolate_LinLin(0.75, SA_02.Places5.Value, 1.0, 0.9, 1.0, True)
            End If
        ElseIf SiteClass = "C" Then
            ' Class C is 1 whatever Sa(0.2) is.
            _temp = 1
        ElseIf SiteClass = "D" Then
            If SA_02.Places5 <= 0.25 Then
                _temp = 1.3
            ElseIf SA_02.Places5 >= 1.25 Then
                _temp = 1.0
            ElseIf SA_02.Places5 > 0.25 And SA_02.Places5 <= 0.5 Then
                _temp = ValretroFunctions.Interpolate_LinLin(0.25, SA_02.Places5.Value, 0.5, 1.3, 1.2, True)
            ElseIf SA_02.Places5 > 0.5 And SA_02.Places5 < 0.75 Then
                _temp = ValretroFunctions.Interpolate_LinLin(0.5, SA_02.Places5.Value, 0.75, 1.2, 1.1, True)
            ElseIf SA_02.Places5 >= 0.75 And SA_02.Places5 <= 1.0 Then
                _temp = 1.1
            Else
                _temp = ValretroFunctions.Interpolate_LinLin(1.0, SA_02.Places5.Value, 1.25, 1.1, 1.0, True)
            End If
        ElseIf SiteClass = "E" Then
            If SA_02.Places5 <= 0.25 Then
                _temp = 2.1
            ElseIf SA_02.Places5 >= 1.0 Then
                _temp = 0.9
            ElseIf SA_02.Places5 > 0.25 And SA_02.Places5 <= 0.5 Then
                _temp = ValretroFunctions.Interpolate_LinLin(0.25, SA_02.Places5.Value, 0.5, 2.1, 1.4, True)
            ElseIf SA_02.Places5 > 0.5 And SA_02.Places5 <= 0.75 Then
                _temp = ValretroFunctions.Interpolate_LinLin(0.5, SA_02.Places5.Value, 0.75, 1.4, 1.1, True)
            Else
                _temp = ValretroFunctions.Interpolate_LinLin(0.75, SA_02.Places5.Value, 1.0, 1.1, 0.9, True)
            End If
        Else
            ' Class F, or any text not in A to E, gives 0.0. Calculations stops before using the
            ' coefficients when the class is F.
            _temp = 0.0
        End If

        ' The result is written to a report only when the caller passes a collection;
        ' UseSimplified and S pass none.
        Output?.Add("Fa", "Site Coefficient based upon Sa(0.2) per Table 4.1.8.4.B", _temp, "NONE", PublicUnits.Unit.None.Places2)
        Return _temp
    End Function

    ''' <summary>
    ''' Site coefficient Fv, found from Sa(1.0) rounded to 3 places and returned as Single. For
    ''' example, class D with Sa(1.0) = 0.25 lies halfway between 0.2 and 0.3, so it falls from 1.3
    ''' to 1.2 and gives 1.25. Class B stays flat at 0.7 from 0.2 to 0.3.
    ''' </summary>
    Private Function Calc_Fv(Optional Output As ClsOutput_Collection = Nothing) As Single
        '4.1.8.4.C -- Based upon Sa(1.0)
        Dim _temp As Single
        If SiteClass = "A" Then
            If SA_10.Places3 <= 0.3 Then
                _temp = 0.5
            ElseIf SA_10.Places3 >= 0.4 Then
                _temp = 0.6
            Else
                _temp = ValretroFunctions.Interpolate_LinLin(0.3, SA_10.Places3.Value, 0.4, 0.5, 0.6, True)
            End If
        ElseIf SiteClass = "B" Then
            If SA_10.Places3 <= 0.1 Then
                _temp = 0.6
            ElseIf SA_10.Places3 >= 0.4 Then
                _temp = 0.8
            ElseIf SA_10.Places3 > 0.1 And SA_10.Places3 < 0.2 Then
                _temp = ValretroFunctions.Interpolate_LinLin(0.1, SA_10.Places3.Value, 0.2, 0.6, 0.7, True)
            ElseIf SA_10.Places3 >= 0.2 And SA_10.Places3 <= 0.3 Then
                _temp = 0.7
            ElseIf SA_10.Places3 > 0.3 And SA_10.Places3 < 0.4 Then
                _temp = ValretroFunctions.Interpolate_LinLin(0.3, SA_10.Places3.Value, 0.4, 0.7, 0.8, True)
            End If
        ElseIf SiteClass = "C" Then
            ' Class C is 1; a value that matches no branch keeps the Single default of 0.
            _temp = 1
        ElseIf SiteClass = "D" Then
            If SA_10.Places3 <= 0.1 Then
                _temp = 1.4
            ElseIf SA_10.Places3 >= 0.4 Then
                _temp = 1.1
            ElseIf SA_10.Places3 > 0.1 And SA_10.Places3 <= 0.2 Then
                _temp = ValretroFunctions.Interpolate_LinLin(0.1, SA_10.Places3.Value, 0.2, 1.4, 1.3, True)
            ElseIf SA_10.Places3 > 0.2 And SA_10.Places3 <= 0.3 Then
                _temp = ValretroFunctions.Interpolate_LinLin(0.2, SA_10.Places3.Value, 0.3, 1.3, 1.2, True)
            ElseIf SA_10.Places3 > 0.3 And SA_10.Places3 <= 0.4 Then
                _temp = ValretroFunctions.Interpolate_LinLin(0.3, SA_10.Places3.Value, 0.4, 1.2, 1.1, True)
            End If
        ElseIf SiteClass = "E" Then
            If SA_10.Places3 <= 0.1 Then
                _temp = 2.1
            ElseIf SA_10.Places3 >= 0.4 Then
                _temp = 1.7
            ElseIf SA_10.Places3 > 0.1 And SA_10.Places3 <= 0.2 Then
                _temp = ValretroFunctions.Interpolate_LinLin(0.1, SA_10.Places3.Value, 0.2, 2.1, 2.0, True)
            ElseIf SA_10.Places3 > 0.2 And SA_10.Places3 <= 0.3 Then
                _temp = ValretroFunctions.Interpolate_LinLin(0.2, SA_10.Places3.Value, 0.3, 2.0, 1.9, True)
            ElseIf SA_10.Places3 > 0.3 And SA_10.Places3 <= 0.4 Then
                _temp = ValretroFunctions.Interpolate_LinLin(0.3, SA_10.Places3.Value, 0.4, 1.9, 1.7, True)
            Else
                _temp = 0.0
            End If
        Else
            _temp = 0.0
        End If

        Output?.Add("Fv", "Site Coefficient based upon Sa(1.0) per Table 4.1.8.4.C", _temp, "NONE", PublicUnits.Unit.None.Places2)
        Return _temp
    End Function

    ''' <summary>
    ''' The stack height is scaled by 0.304801 before UseSimplified compares it with the 60 m limit
    ''' it reports.
    ''' </summary>
    Private Function H() As Double
        Return StackHt() * 0.304801
    End Function

    ''' <summary>
    ''' Decides whether the static force procedure may be used and returns True when either check
    ''' passes. Its report lines are built in a local collection and appended to the caller's
    ''' collection only when one is given. FEA must already be set, because Calc_Ta reads the
    ''' dynamic modes.
    ''' </summary>
    Private Function UseSimplified(Optional ByRef _Output As ClsOutput_Collection = Nothing) As Boolean
        Dim Output As New ClsOutput_Collection

        Dim _Fa As Double = Calc_Fa()
        Dim _Fv As Double = Calc_Fv()
        'does is meet simplified criteria to use the ESFP to calc V?  
        Output.AddLine("Verify that Equivalent Static Force Procedure can be Used {4.1.8.11}", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
        ' For example, IE = 1.3, Fa = 1.24 and Sa(0.2) = 0.4 give Param1 = 0.645, which is not
        ' below 0.35, so Check1 is false.
        Dim Param1 As Double = IE * _Fa * SA_02.Places5 '4.1.8.7(a)
        Output.Add("Param1", "Paramater per 4.1.8.7(a):  IE * Fa * Sa(0.2)", Param1, "NONE", PublicUnits.Unit.None.Places3)
        Dim Check1 As Boolean
        If Param1 < 0.35 Then Check1 = True Else Check1 = False
        Output.Add("Check1", "Is Param1 < 0.35  {Para 4.1.8.7(a)}", ValretroFunctions.Boolean_To_String(Check1), "NONE", PublicUnits.Unit.String)

        Dim Check2 As Boolean   '4.1.8.7(b)
        Dim _Ta As Double = Calc_Ta()

        ' Check2 needs both the scaled height under 60 and the first-mode period under 2 seconds.
        If H() < 60 And _Ta < 2 Then Check2 = True Else Check2 = False
        Output.Add("Check2", "Is h < 60 m and Ta < 2 sec?", ValretroFunctions.Boolean_To_String(Check2), "NONE", PublicUnits.Unit.String)
        Output.AddBlank()

        Dim Result As Boolean
        ' Passing either check alone is enough.
        If Check1 Or Check2 Then
            Output.AddLine("Since either Check1 or Check2 are true, the structure can be analyzed ", Colors.Green, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            Output.AddLine("using the equivalent Static Force procedure described in 4.1.8.11", Colors.Green, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            Output.AddBlank()
            Result = True
        Else
            Output.AddLine("Since neither Check1 or Check2 are true, the structure can not be analyzed using the", Colors.Red, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            Output.AddLine("simplified procedure.  ValretroStack does not handle the detailed analysis at this time.", Colors.Red, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            Output.AddBlank()
            Result = False
        End If

        _Output?.Add(Output)

        Return Result
    End Function

    ''' <summary>
    ''' Design spectral acceleration at period T, built from seven (period, value) points listed
    ''' from 999 s down to 0. The value is Fa*Sa(0.2) for 0 to 0.2 s, the smaller of Fv*Sa(0.5) and
    ''' Fa*Sa(0.2) at 0.5 s, and Fv*Sa(2.0)/2 from 4 s onward. For example, Fa = 1.24 and Sa(0.2) =
    ''' 0.4 give 0.496 at T = 0 and T = 0.2.
    ''' </summary>
    Overridable Function S(T As Double) As Parameter
        'Spectral Acceleration 4.1.8.4(7)
        Dim _Fa As Double = Calc_Fa()
        Dim _Fv As Double = Calc_Fv()
        Dim List_x As New List(Of Object)
        Dim List_y As New List(Of Object)
        List_x.Add(999)
        List_y.Add(_Fv * SA_20.Places5.Value / 2)
        List_x.Add(4)
        List_y.Add(_Fv * SA_20.Places5.Value / 2)
        List_x.Add(2)
        List_y.Add(_Fv * SA_20.Places5.Value)
        List_x.Add(1)
        List_y.Add(_Fv * SA_10.Places5.Value)
        List_x.Add(0.5)
        List_y.Add(Math.Min(_Fv * SA_05.Places5.Value, _Fa * SA_02.Places5.Value))
        List_x.Add(0.2)
        List_y.Add(_Fa * SA_02.Places5.Value)
        List_x.Add(0)
        List_y.Add(_Fa * SA_02.Places5.Value)
        ' The points are passed as matching period and value lists with T as the lookup key.
        Dim _Val As Double = ValretroFunctions.List_Lookup(List_x.ToListOfDouble, List_y.ToListOfDouble, T, True, True)

        Return New Parameter("S(T)", "Design Spectral acceleration values from Para 4.1.8.4(7)", _Val, "NONE", PublicUnits.Unit.None.Places3)
    End Function

    ''' <summary>
    ''' The period comes from the model's first-mode results, so FEA must be assigned before any
    ''' caller runs this, which Calculations does first.
    ''' </summary>
    Private Function Calc_Ta(Optional Output As ClsOutput_Collection = Nothing) As Double
        'Approx Fundamental Period Table 4.1.8.11.
        'Use the lowest period of the first mode of vibration
        With FEA.DynModes.MinPeriodFirstMode()
            Dim _Ta As Double = .Period
            Output?.Add("Ta", "Lowest period of First mode of vibration", _Ta, "NONE", PublicUnits.Unit.Dynamic.Period)
            Return _Ta
        End With
    End Function

    ''' <summary>
    ''' Higher-mode factor Mv, chosen by the ratio Sa(0.2)/Sa(2.0) and looked up at the first-mode
    ''' period. For example, Sa(0.2) = 0.4 and Sa(2.0) = 0.1 give a ratio of 4, which selects the
    ''' first table. That table gives 1 up to 1 s and 1.2 from 2 s on.
    ''' </summary>
    Private Function Calc_Mv(Optional Output As ClsOutput_Collection = Nothing) As Double
        'Higher Mode Factor Table 4.1.8.11
        Dim Ra As Double = SA_02.Places5 / SA_20.Places5
        Dim _Ta As Double = Calc_Ta()
        Dim _Mv As Double
        ' If Sa(2.0) is zero, the Double division gives infinity or NaN and the comparison is
        ' false, so the second table is used. Validate flags a zero Sa(2.0) separately.
        If Ra < 8 Then 'Table 4.1.8.11 (a) SRFS
            Dim List_x As New List(Of Object)
            Dim List_y As New List(Of Object)
            List_x.Add(999)
            List_y.Add(1.2)
            List_x.Add(4)
            List_y.Add(1.2)
            List_x.Add(2)
            List_y.Add(1.2)
            List_x.Add(1)
            List_y.Add(1)
            List_x.Add(0)
            List_y.Add(1)
            _Mv = ValretroFunctions.List_Lookup(List_x.ToListOfDouble, List_y.ToListOfDouble, _Ta, True, True)
        Else 'Table 4.1.8.11(b) Other Systems
            Dim List_x As New List(Of Object)
            Dim List_y As New List(Of Object)
            List_x.Add(999)
            List_y.Add(2.2)
            List_x.Add(4)
            List_y.Add(2.2)
            List_x.Add(2)
            List_y.Add(2.2)
            List_x.Add(1)
            List_y.Add(1)
            List_x.Add(0)
            List_y.Add(1)
            _Mv = ValretroFunctions.List_Lookup(List_x.ToListOfDouble, List_y.ToListOfDouble, _Ta, True, True)
        End If
        ' Both branches report under the same label, whichever table was used.
        Output?.Add("Mv", "Higher Mode Factor   {'Other System per Table 4.1.8.11}", _Mv, "NONE", PublicUnits.Unit.None.Places2)
        Return _Mv
    End Function

    ''' <summary>
    ''' Entry point. It stores the model for the helper methods and writes the header, input echo
    ''' and period. It then issues a message only for site class F or a failed simplified check.
    ''' Otherwise it computes V and Ft, adds joint and member loads to SeismicLoads, and appends a
    ''' summary table.
    ''' </summary>
    Public Overridable Function Calculations(_FEA As ClsRisFEA) As ClsOutput_Collection Implements ISeismicStandard.Calculations
        Dim Output As New ClsOutput_Collection
        FEA = _FEA

        Output.AddHdr(0, "Seismic Loads per NBCC 2010", "National Building Code of Canada (NBCC) 2010 Seismic Analysis", "All seismic loads are based upon the lowest period calculated for Mode 1.", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Output.AddBlank()
        Output.Add(InputEcho)
        Output.AddBlank()

        ' One period value is reused for S(Ta) and Ft, and Calc_Mv and UseSimplified read the same
        ' first-mode period.
        Dim _Ta_05 As Double = Calc_Ta(Output)
        Output.AddBlank()

        ' Class F is tested before UseSimplified, so its zero site coefficients never reach the
        ' shear formula.
        If SiteClass = "F" Then
            Output.AddLine("Site Class F requires a site-specific evaluation {Table 4.1.8.4.A}; the site coefficients Fa and Fv are not defined here.", Colors.Red, HorizontalAlignment.Center, 12, General.HTMLFontStyle.Regular)
        ElseIf UseSimplified(Output) Then 'Use Simplified Method
            Dim _Mv As Double = Calc_Mv(Output)

            'develop Fx
            Dim T_Elev_Wx As Double = 0
            Dim List_Fx As New List(Of Object)
            Dim List_Elev_Wx As New List(Of Double)
            Dim List_Elev_WxHx As New List(Of Double)
            Dim List_Hx As New List(Of Double)
            Dim MembIdx As New List(Of Integer)

            ' Members and RisElems are read with the same index y, so the two lists are expected
            ' to line up one-to-one. Only cylinder and modified-cylinder members contribute weight
            ' and receive load.
            For y = 0 To FEA.RisElems.Count - 1
                Dim _Memb As ClsMemb = FEA.Members(y)
                Dim _RisElem As ClsRisElem = FEA.RisElems(y)
                Dim Height As Double = _RisElem.Elevation
                Dim Bot_Ht As Double = FEA.RisElems.ElBot(_RisElem)
                Dim Ave_Ht As Double = 0.5 * (Height + Bot_Ht)
                Dim Ht As Double = Height - Bot_Ht 'height of the section
                If _Memb.MembType = "CYLINDER" Or _Memb.MembType = "MODIFIED CYLINDER" Then
                    ' Wx is the effective mass per inch times the member length in inches. hx is
                    ' the midpoint between the element's elevation and the bottom elevation of its
                    ' section.
                    Dim Wx As Double = FEA.Masses.EffMembMass_lb_per_in(_Memb.Num, FEA.Members, FEA.Joints, True, True) * _Memb.L.Inches
                    T_Elev_Wx += Wx
                    List_Elev_Wx.Add(Wx)
                    List_Hx.Add(Ave_Ht)
                    List_Elev_WxHx.Add(Wx * Ave_Ht)
                    ' List_Fx holds the section height, not a force; it later turns each member's
                    ' Fx into a load per unit length.
                    List_Fx.Add(Ht)
                    MembIdx.Add(y)
                End If
            Next
            Dim W As Double = List_Elev_Wx.Sum
            Output.Add("W", "Total Weight of Structure", W, "ENGLISH", PublicUnits.Unit.Force.Lb_N)

            'Para 4.1.8.11(2)
            Dim V1 As Double = S(_Ta_05).Value * _Mv * IE * W / (Rd * Ro)
            ' V1 = S(Ta)*Mv*IE*W/(Rd*Ro). For example, S(Ta) = 0.3, Mv = 1, IE = 1.3, W = 10000
            ' and Rd = Ro = 1 give V1 = 3900.
            Output.Add("V1", "Minimum Lateral Force: S(Ta)*Mv*IE*W/(Rd*Ro) {8.1.8.11(2)}", V1, "ENGLISH", PublicUnits.Unit.Force.Lb_N)
            'Para 4.1.8.11(2c)
            Dim Vmin As Double = S(2.0).Value * _Mv * IE * W / (Rd * Ro)
            Output.Add("Vmin", "V not less than: S(2.0)*Mv*Ie*W/(Rd*Ro)  {8.1.8.11(2c)}", Vmin, "ENGLISH", PublicUnits.Unit.Force.Lb_N)
            'Calc V
            Dim V As Double = Math.Max(V1, Vmin)
            ' V is the larger of V1 and the same formula evaluated at T = 2.0.
            Output.Add("V", "The greater of V1 or Vmin", V, "ENGLISH", PublicUnits.Unit.Force.Lb_N)

            'Calc F_t -- only does if Ta > 0.7 per Para 4.1.8.11(6)
            Dim Ft1 As Double = 0.07 * _Ta_05 * V '4.1.8.11(7)
            ' With Ta = 1.0 and V = 3900, Ft1 = 0.07*1.0*3900 = 273 and Ftmax = 975, so Ft is 273.
            ' Below 0.7 s, Ft is zero regardless.
            Output.Add("Ft1", "Force acting at the top of the structure  {Para 4.1.8.11(7)}", Ft1, "ENGLISH", PublicUnits.Unit.Force.Lb_N)
            Dim FtMax As Double = 0.25 * V
            Output.Add("Ftmax", "Ft need not exceed 0.25*V   {Para 4.1.8.11(6)}", FtMax, "ENGLISH", PublicUnits.Unit.Force.Lb_N)
            Dim Ft As Double
            If _Ta_05 < 0.7 Then
                Ft = 0
                Output.Add("Ft", "Since Ta < 0.7 sec, then Ft can be taken as zero {4.1.8.11(6)}", Ft, "ENGLISH", PublicUnits.Unit.None.Places2)
            Else
                Ft = Math.Min(Ft1, FtMax)
                Output.Add("Ft", "The lessor of Ft1 or Ftmax", Ft, "ENGLISH", PublicUnits.Unit.Force.Lb_N)
            End If
            ' A nonzero Ft is applied as a point load at the first joint in the model's joint
            ' list.
            If Ft > 0 Then SeismicLoads.AddJointLd("Seismic Ft Load at top", FEA.Joints(0).Num, Ft, "Seismic")

            ' If no member qualified, this sum is zero, but the loop below then has no iterations,
            ' so nothing is divided by it.
            Dim WxHxSum As Double = List_Elev_WxHx.Sum

            Dim New_LoadsLbs As New List(Of Double)
            For k = 0 To MembIdx.Count - 1
                ' The Wx*hx list holds one entry per member that passed the cylinder test in the
                ' first loop, and MembIdx holds that member's index.
                Dim WxHx As Double = List_Elev_WxHx(k)
                ' The share of V - Ft is proportional to Wx*hx, so the Fx values add back up to V
                ' - Ft.
                Dim Fx As Double = (V - Ft) * WxHx / WxHxSum
                New_LoadsLbs.Add(Fx)

                ' Dividing by the section height spreads Fx evenly along the member before it is
                ' added as a uniform load.
                Dim _loadTemp As Double = (Fx / List_Fx(k))

                SeismicLoads.AddMembUni_lb_per_ft("Seismic Load", FEA.Members(MembIdx(k)).Num, _loadTemp, "Seismic")
            Next

            'Add Summary and Table
            List_Elev_Wx.Add(List_Elev_Wx.Sum)
            ' The totals appended here form the last row of the Wx, Wx*hx and Fx columns in the
            ' table below.
            New_LoadsLbs.Add(New_LoadsLbs.Sum)
            List_Elev_WxHx.Add(List_Elev_WxHx.Sum)

            ' The table is built with the columns hx, Wx, Wx*hx and Fx, plus a note giving the
            ' distribution formula.
            Dim newtbl As New ClsTableData(Me, 1, "Seismic Loads", Nothing, "", True, True, True)
            newtbl.Cols.AddDouble("hx", "", PublicUnits.Unit.Elevation.Places3, List_Hx)
            newtbl.Cols.AddDouble("Wx", "", PublicUnits.Unit.Force.Lb_N, List_Elev_Wx)
            newtbl.Cols.AddDouble("Wx*hx", "", PublicUnits.Unit.Moment.Lbft_Nm, List_Elev_WxHx)
            newtbl.Cols.AddDouble(Html.Subscript("F", "x"), "", PublicUnits.Unit.Force.Lb_N, New_LoadsLbs)
            newtbl.Notes.AddLine("Fx  = (V - Ft) * Wx * hx / (Summation(Wx*hx))  {4.1.8.11}")


            ' The table's rendered output is appended to the report after the shear and Ft lines.
            Output.Add(newtbl.Output(Nothing, True))
        Else
            'For structures where the simplified method is not adequate (4.1.8.7(c)) --
            'A more detailed procesure is required which will require a modal analysis of the 
            'structure.  Not yet functioning in ValretroStack.
            Output.AddLine("This stack requires a detailed procedure, and ValretroStack currently only handles Simplified", Colors.Red, HorizontalAlignment.Center, 12, General.HTMLFontStyle.Regular)
        End If

        ' A closing blank line is added on every path, including the class F and
        ' detailed-procedure messages.
        Output.AddBlank()
        Return Output
    End Function
End Class

' Holds one AISC 360-10 fatigue entry for a stack: a starting elevation, a fatigue category, that
' category's tabulated constant and threshold, and three plate dimensions used only by categories
' C' and C''. Setting the category looks up the constant and threshold in a shared table loaded
' from an embedded XML resource. Every property setter then calls Validate, which re-checks the
' elevation, raises change notifications for the bound UI entries and validates the parent. The UI
' entries built in the constructor bind to these properties and decide which fields are editable.
' Calc_Fsr turns the stored inputs and the separately set NumCycles into a design stress range,
' optionally logging each step, while Clone, FileIO and Help copy, persist and document the same
' fields.
Imports System.ComponentModel

<Serializable>
Public Class ClsFatigue_AISC36010
    Inherits WPFNotificationsBase
    Implements IUserInput
    Implements IElevation
    Implements ValretroFileIO.IFileIO

    '=========================================================================================================================================================================
    '   PROPERTIES
    '=========================================================================================================================================================================

    'Elevation
    Public Property Elevation As Double Implements IElevation.Elevation
        Get
            ' The first entry reports the global stack height and overwrites the stored value on
            ' every read, so anything set or loaded for it is replaced; the constructor disables
            ' its entry for the same reason.
            If IsFirstItem Then _Elevation = ElevationHelper.StackHtGlobal
            Return _Elevation
        End Get
        Set(value As Double)
            _Elevation = value
            ' Every setter in this class follows the same pattern: store the value, then call
            ' Validate, so each assignment re-runs elevation checking, notifications and parent
            ' validation.
            Validate()
        End Set
    End Property
    Private _Elevation As Double
    Public Property ElevUI As UIEntry

    'AISC 360-10 CATEGORY DROPDOWN
    Public ReadOnly Property CategoryList As List(Of String)
        Get
            Dim list = New List(Of String)
            ' Rebuilt from the shared category table on every read, so the dropdown items follow
            ' the table's row order and nothing is cached between calls.
            For i As Integer = 0 To dtFatigueAISC36010Categories.Rows.Count - 1
                list.Add(dtFatigueAISC36010Categories.Rows(i).Item("Category"))
            Next
            Return list
        End Get
    End Property
    Public ReadOnly Property EnableParameters As Boolean
        Get
            ' True only for the two categories whose Fsr formulas use A2, W and Tp; those three
            ' entries bind their enabled state to this property.
            Return Category = "C'" OrElse Category = "C''"
        End Get
    End Property
    Public Property Category As String
        Get
            Return _Category
        End Get
        Set(value As String)
            ' The field is written before the lookup because GetFatigueAISC36010CategoryDetails
            ' reads _Category, not the value argument.
            _Category = value
            ' This lookup assigns Cf and Fth through their setters, so Validate runs for each of
            ' them before the call below.
            GetFatigueAISC36010CategoryDetails()
            Validate()
        End Set
    End Property
    Private _Category As String
    Public Property CategoryUI As UIDropDown

    'Constant used in Eqn A-3-1
    Public Property Cf As Double
        Get
            Return _Cf
        End Get
        Set(value As Double)
            _Cf = value
            Validate()
        End Set
    End Property
    Private _Cf As Double
    Public Property CfUI As UIEntry

    'Fth
    Public Property Fth As Double
        Get
            Return _Fth
        End Get
        Set(value As Double)
            _Fth = value
            Validate()
        End Set
    End Property
    Private _Fth As Double
    Public Property FthUI As UIEntry

    'A2
    Public Property A2 As Double
        Get
            Return _A2
        End Get
        Set(value As Double)
            _A2 = value
            Validate()
        End Set
    End Property
    Private _A2 As Double
    Public Property A2UI As UIEntry

    'W
    Public Property W As Double
        Get
            Return _W
        End Get
        Set(value As Double)
            _W = value
            Validate()
        End Set
    End Property
    Private _W As Double
    Public Property WUI As UIEntry


    'Tp
    Public Property Tp As Double
        Get
            Return _Tp
        End Get
        Set(value As Double)
            _Tp = value
            Validate()
        End Set
    End Property
    Private _Tp As Double
    Public Property TpUI As UIEntry

    '=========================================================================================================================================================================
    '   CONSTRUCTOR
    '=========================================================================================================================================================================
    Public Sub New()

        'ELEVATION
        ElevUI = New UIEntry(Me, NameOf(Elevation), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Elevation.Flex3,
            "Elevation", "Elevation for the start of the fatigue category being specified.  The category is assumed to start at the elevation entered, and then go to the elevation entered on the following line." &
            "  If no elevation is entered on the next line, then it is assumed to go from this elevation to the bottom of the stack.  The first elevation entered should be the top of the stack, and if it is not then it will be automatically changed upon losing this form." &
            "  The elevations should be entered in decreasing order.", NameOf(ElevUI)) With {.SetEnable = Function(x As ClsFatigue_AISC36010) Not x.IsFirstItem}

        'CATEGORY
        CategoryUI = New UIDropDown(Me, NameOf(Category), "Category", "The fatigue category for the worst case joint located in the elevation range being specified for the stack." &
            "  For more detail on categories refer to the help.", NameOf(CategoryUI)) With {.BindItemSource = NameOf(CategoryList)}

        'Cf
        CfUI = New UIEntry(Me, NameOf(Cf), PublicConst.UITypes.ScientificU, PublicUnits.Unit.Scientific.Places3, Html.Subscript("C", "f"), "Constant that is looked up based upon Category from Table A-3.1", NameOf(CfUI)) With {.SetEnable = Function(x As ClsFatigue_AISC36010) False}

        'Fth
        FthUI = New UIEntry(Me, NameOf(Fth), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Stress.Ksi_Mpa.Places2, Html.Subscript("F", "th"), "Threshold allowable stress range, maximum stress range for indefinite design life from Table A-3.1.  Thi sis looked up based upon Category.", NameOf(FthUI)) With {.SetEnable = Function(x As ClsFatigue_AISC36010) False}

        'A2
        A2UI = New UIEntry(Me, NameOf(A2), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Length.In_mm, "2a", "Length of the non-welded root face in the direction of the thickness of the tension-loaded plate.  This is only used for category C' and C''.", NameOf(A2UI)) With {.SetEnable = Function(x As ClsFatigue_AISC36010) x.EnableParameters}

        'W
        WUI = New UIEntry(Me, NameOf(W), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Length.In_mm, "w", "Leg size of the reinforcing or contouring fillet, if any, in the direction of the thickness of the tension-loaded plate.  This is only used for category C' and C''.", NameOf(WUI)) With {.SetEnable = Function(x As ClsFatigue_AISC36010) x.EnableParameters}

        'Tp
        TpUI = New UIEntry(Me, NameOf(Tp), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Length.In_mm, Html.Subscript("t", "p"), "Thickness of tension loaded plate.  This is only used for category C' and C''.", NameOf(TpUI)) With {.SetEnable = Function(x As ClsFatigue_AISC36010) x.EnableParameters}

        ' Runs only after every UI entry has been assigned, so the Validate calls triggered by
        ' each default assignment run with all entries already created.
        Defaults()
    End Sub

    '=========================================================================================================================================================================
    '   DEFAULTS
    '=========================================================================================================================================================================
    Public Sub Clear()
        ' Clear resets to the same values a new instance gets; Cf and Fth are never assigned
        ' directly here but come from the lookup triggered by setting Category to C.
        Defaults()
    End Sub
    Private Sub Defaults()
        Elevation = ElevationHelper.StackHtGlobal
        Category = "C"
        Tp = 0.5
        A2 = 0.25
        W = 0.25
    End Sub
    Public Overrides Sub Validate()
        ClearErrorsAll()
        ' During a lift analysis, errors are still cleared, but nothing is checked, no
        ' notifications are raised and the parent is not validated.
        If GlobalVars.IsLiftAnalysis Then Exit Sub

        'Elevation
        ValidateElevation(NameOf(Elevation), Elevation, "AISC Fatigue")
        ' Raised after the check so the bound entry rereads the value, which for the first entry
        ' may now be the stack height.
        RaisePropertyChanged(NameOf(Elevation))

        'Enable Parameters
        RaisePropertyChanged(NameOf(EnableParameters))

        'Fth
        RaisePropertyChanged(NameOf(Fth))

        'Cf
        RaisePropertyChanged(NameOf(Cf))

        'W
        RaisePropertyChanged(NameOf(W))

        'A2
        RaisePropertyChanged(NameOf(A2))

        'Tp
        RaisePropertyChanged(NameOf(Tp))

        ' Runs last so the parent sees this entry's errors as they stand after this pass.
        ValidateParent()
    End Sub

    '=========================================================================================================================================================================
    '   LOAD FATIGUE CATEGORY DATA
    '=========================================================================================================================================================================
    Private Shared dtFatigueAISC36010Categories As DataTable = XMLResources.GetTable(My.Resources.FatigueAISC36010Categories, "FatigueAISC36010Category")

    '=========================================================================================================================================================================
    '   CALCULATIONS
    '=========================================================================================================================================================================
    Public Function Calc_Fsr(Optional Units As String = "ENGLISH", Optional Output As ClsOutput_Collection = Nothing) As Double
        Dim Fsr As Double
        Select Case Category
            ' Eqn A-3-1 divides the table constant Cf by the cycle count and raises the result to
            ' 0.3333, close to a cube root, then floors it at Fth so a large cycle count never
            ' drops below the threshold.
            Case "A", "B", "B'", "C", "D", "E", "E'"
                ' NumCycles is a ULong and Cf a Double, so the division is floating point; for
                ' example, a ratio of 1000 gives about 10.0.
                Fsr = (Cf / NumCycles) ^ 0.3333
                If Fsr < Fth Then Fsr = Fth
                If Output IsNot Nothing Then Output.Add("Fsr", "Design Stress Range:  (Cf/N)^0.333 >= Fth   {Eqn A-3-1}", Fsr, Units, PublicUnits.Unit.Stress.Ksi_Mpa.Places2)
            ' C' uses the fixed constant 44*10^8 instead of Cf and applies no Fth floor; the
            ' reduction factor Rpjp takes its place. With the defaults Tp = 0.5, A2 = 0.25 and W =
            ' 0.25, the numerator is 0.65 - 0.295 + 0.36 = 0.715, and dividing by 0.5^0.167 ≈
            ' 0.891 gives Rpjp ≈ 0.803.
            Case "C'"
                'Calc Rpjp
                Dim Rpjp As Double = (0.65 - 0.59 * (A2 / Tp) + 0.72 * (W / Tp)) / (Tp ^ 0.167)
                ' Capped at 1 so the factor can only reduce the base stress range, never raise it.
                If Rpjp > 1 Then Rpjp = 1
                ' With N = 2,000,000 the base term is 2200^0.3333 ≈ 13.0, so the defaults give Fsr
                ' ≈ 0.803 × 13.0 ≈ 10.4.
                Fsr = Rpjp * (44 * 10 ^ 8 / NumCycles) ^ 0.3333
                If Output IsNot Nothing Then
                    Output.Add("Rpjp", "Reduction factor {A-3.4}", Rpjp, Units, PublicUnits.Unit.None.Places3)
                    Output.Add("Fsr", "Rpjp * ((44*10^8) / N)^0.333", Fsr, Units, PublicUnits.Unit.Stress.Ksi_Mpa.Places2)
                End If
            ' C'' drops the root-face term, so A2 has no effect here. With the defaults, Rfil =
            ' (0.06 + 0.36) / 0.891 ≈ 0.471; it is likewise capped at 1 and has no Fth floor.
            Case "C''"
                Dim Rfil As Double = (0.06 + 0.72 * (W / Tp)) / (Tp ^ 0.167)
                If Rfil > 1 Then Rfil = 1
                Fsr = Rfil * (44 * 10 ^ 8 / NumCycles) ^ 0.3333
                If Output IsNot Nothing Then
                    Output.Add("Rfil", "Reduction factor {A-3.5}", Rfil, Units, PublicUnits.Unit.None.Places3)
                    Output.Add("Fsr", "Rfil * ((44*10^8) / N)^0.333", Fsr, Units, PublicUnits.Unit.Stress.Ksi_Mpa.Places2)
                End If
            Case "F"
                ' Eqn A-3-2 uses exponent 0.167, roughly a sixth root, so Fsr falls much more
                ' slowly as N grows than in the cube-root cases; it is still floored at Fth.
                Fsr = (Cf / NumCycles) ^ 0.167
                If Fsr < Fth Then Fsr = Fth
                If Output IsNot Nothing Then Output.Add("Fsr", "Design Stress Range:  (Cf/N)^0.167 >= Fth   {Eqn A-3-2}", Fsr, Units, PublicUnits.Unit.Stress.Ksi_Mpa.Places2)
            Case Else
                ' Any other category string yields zero rather than an exception, and the output
                ' line names the unrecognized value.
                Fsr = 0
                If Output IsNot Nothing Then Output.Add("Fsr", "Design Stress Range: " & Category & " is not a valid category", Fsr, Units, PublicUnits.Unit.Stress.Ksi_Mpa.Places2)
        End Select
        Return Fsr
    End Function

    '=========================================================================================================================================================================
    '   RETURN EACH ROW WHERE THE SELECTION CRITERIA IS MET
    '   It is assumed the selection criteria will always return AT MOST 1 ROW
    '   Apostrophe = '' and Double Quote = """
    '=========================================================================================================================================================================
    Public Sub GetFatigueAISC36010CategoryDetails()
        ' Works on a local copy so the escaping below doesn't alter the stored category.
        Dim Category As String = _Category
        ' DataTable.Select delimits string literals with single quotes, so each one is doubled: C'
        ' becomes C'' and the filter reads Category='C'''.
        If Category.Contains("'") Then Category = Category.Replace("'", "''")
        Dim SearchString As String = "Category='" & Category & "'"
        ' Only the first match is used; with no match, Cf and Fth keep their previous values.
        Dim RowList() As DataRow = dtFatigueAISC36010Categories.Select(SearchString)
        If RowList.Length > 0 Then
            If RowList(0).Item("Cf") IsNot Nothing AndAlso RowList(0).Item("Fth") IsNot Nothing Then
                ' Assigning through the properties runs Validate for each value.
                Cf = Convert.ToDouble(RowList(0).Item("Cf").ToString)
                ' An empty Fth cell leaves the previous threshold in place instead of being
                ' converted.
                If RowList(0).Item("Fth").ToString <> "" Then Fth = Convert.ToDouble(RowList(0).Item("Fth").ToString)
            End If
        End If
    End Sub

    '=========================================================================================================================================================================
    '   CLONE, FILE IO
    '=========================================================================================================================================================================
    Public Function Clone() As ClsFatigue_AISC36010
        Dim Cln As New ClsFatigue_AISC36010
        ' For the first entry the getter returns the stack height, so the clone receives that
        ' value rather than the stored one.
        Cln.Elevation = Elevation
        ' Category is copied before Cf and Fth, so the table values its lookup sets are then
        ' replaced by the source's own Cf and Fth.
        Cln.Category = Category
        Cln.Cf = Cf
        Cln.Fth = Fth
        Cln.A2 = A2
        Cln.W = W
        Cln.Tp = Tp
        Return Extensions.[With](Cln)
    End Function
    Public Overrides Sub FileIO(prefix As String)
        ' Each key is the caller's prefix plus a fixed name, so entries written under distinct
        ' prefixes stay apart.
        ValretroFileIO.LineIO(prefix & "ELEVATION", Elevation, 0)
        ValretroFileIO.LineIO(prefix & "CATEGORY", Category, "C")
        ' A category of F' is replaced by F after the category line is processed, because Calc_Fsr
        ' has no F' case and would return zero for it.
        If Category = "F'" Then Category = "F"
        ' These lines come after Category, so any Cf and Fth values they assign replace those set
        ' by the category lookup.
        ValretroFileIO.LineIO(prefix & "CF", Cf)
        ValretroFileIO.LineIO(prefix & "FTH", Fth)
        ValretroFileIO.LineIO(prefix & "2A", A2)
        ValretroFileIO.LineIO(prefix & "W", W)
        ValretroFileIO.LineIO(prefix & "TP", Tp)
    End Sub

    '=========================================================================================================================================================================
    '   IUSERINPUT
    '=========================================================================================================================================================================
    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            ' Returns the seven editable entries used by the help builder; NumCycles has no entry
            ' here, so it is never edited through this list.
            Return {ElevUI, CategoryUI, CfUI, FthUI, A2UI, WUI, TpUI}
        End Get
    End Property

    '=========================================================================================================================================================================
    '   HELP
    '=========================================================================================================================================================================
    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            ' Builds the explanatory text, reference link and diagram first, then passes them with
            ' the UserInput entries, the caller's TOC level and header alignment to the standard
            ' help builder.
            Dim Output As New ClsOutput_Collection
            Output.AddLineMulti("Enter the fatigue category or categories for the stack.  Only one category could be specified for the entire stack, in which case you would enter the elevation as the top of the stack." &
                "  If you want to specify multiple categories for the stack, then start at the top and then work down.  A category is assumed to apply from the elevation entered down until the next elevation specified." &
                "  Detail about the categories can be found in an exceprt taken from the AISC manual, which is linked below.", TextIndent:=105)
            Output.AddBlank()
            Output.AddURL("", "https://docs.example/downloads/reference/AISC_360_10_Table_A_3_1.pdf", "AISC Reference for Fatigue Categories")
            Output.AddBlank()
            Output.AddLineMulti("In the case of Catgories C' and C'', pleae refer to the following image for the additional inputs required:", TextIndent:=105)
            Output.AddBlank()
            ' The diagram shows the 2a, w and tp inputs that only categories C' and C'' use.
            Output.AddImage("AISC_360_10_Fatigue_Diagram", 350)
            Output.AddBlank()
            Return HelpBuilders.HelpBuilder.Standard(UserInput, "  Fatigue Code: American AISC 360-10", "Fatigue Code: American AISC 360-10", "", "", Extensions.[With](Output), TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

    '=========================================================================================================================================================================
    '   RESULTS
    '=========================================================================================================================================================================
    'NUMBER OF CYCLES, USED TO CALC FSR
    Public Property NumCycles As ULong

End Class

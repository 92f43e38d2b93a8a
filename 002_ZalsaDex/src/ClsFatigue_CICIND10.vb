''' <summary>
''' Checks a stack for fatigue from vortex shedding. It gathers per-element elevation, mode shape,
''' diameter, mass, inertia and yield stress from the FEA model, then computes Palmgren-Miner sums
''' and reports FAIL when any sum exceeds 1. FatigueStresses picks the reduced path (one sum per
''' elevation) or the full path (a matrix over elevation and wind-speed fraction) from
''' Vortex.Use_Full. Both paths read the parallel lists filled by Setup_Lists, which must run first.
''' The full path then needs Setup_Full_Matricies, Setup_Full_Syn, Setup_Full_San, Setup_Full_a,
''' Setup_Full_Mz and Setup_Full_Mz_max in that order, because each step reads matrices filled by
''' the one before.
''' </summary>
<Serializable>
Public Class ClsFatigue_CICIND10
    Inherits FatigueBase
    Implements IFatigueStandard
    ''' <summary>
    ''' Cycle count where Fat_Ssr changes the S-N slope from -1/3 to -1/5; Fat_K and Fat_f's
    ''' exponent choice hinge on the same point.
    ''' </summary>
    Private Const Nwo As Double = 5000000
    ''' <summary>
    ''' Number of stress levels per elevation, and the column count of Full_a; Setup_Full_a fills
    ''' indices 0 to 99.
    ''' </summary>
    Private Const AInt As Integer = 100
    ''' <summary>
    ''' Rows is Vortex.Rows plus one for the grade row that Setup_Lists appends; Cols is the number
    ''' of wind-speed fractions in Vortex.Full_F. Both are set in Setup_Full_Matricies before any
    ''' full-path matrix is built.
    ''' </summary>
    Private Rows, Cols As Integer
    ''' <summary>
    ''' Largest entry of Full_Mz; it decides PASS/FAIL on the full path and the decimal places of
    ''' the Mn table.
    ''' </summary>
    Private Full_Mz_Val As Double
    ''' <summary>
    ''' Indexed (elevation row, wind-speed column), except Full_Syn, which has a single row, and
    ''' Full_a, which is (elevation row, stress level).
    ''' </summary>
    Private Full_Mz, Full_San, Full_Syn, Full_a As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix

    Private _Partial_SF_Fatigue As Double

    Public Property Title As String = "Standard: CICIND 2010"
    ''' <summary>
    ''' Built with the value Title holds at construction, so later changes to Title do not change
    ''' this entry's default text.
    ''' </summary>
    Public Property TitleUI As UIEntry = New UIEntry(Me, NameOf(Title), UITypes.Title, Unit.String,
                                                     Me.Title, "CICIND 2010 'Model Code for Steel Chimneys'") With {.Description = Title}

    ''' <summary>
    ''' The getter only reports how many entries the collection holds; the setter ignores the value
    ''' and just revalidates, so an edit from the UI triggers the checks without changing the
    ''' categories.
    ''' </summary>
    Public Property Categories As String
        Get
            Return CICIND_Cat.Count.ToString & " Entries"
        End Get
        Set(value As String)
            Validate()
        End Set
    End Property
    Public Property CategoriesUI As UIButton = New UIButton(Me, NameOf(Categories), "Categories", "Click button to enter fatigue categories for stack.  User can either enter a single value for the entire stack, or define different categories for elevation ranges of stack.") With {.Description = "Construction Detail Category", .ClickMethod = AddressOf CategoriesClick}
    ''' <summary>
    ''' Edits CICIND_Cat in place through the grid dialog, then revalidates so the error list
    ''' matches the new entries.
    ''' </summary>
    Public Sub CategoriesClick()
        WPFUserInputDG.Edit(CICIND_Cat, "Fatigue CICIND 2010 Categories for Stack")
        Validate()
    End Sub

    Public Property Partial_SF_Fatigue As Double
        Get
            Return _Partial_SF_Fatigue
        End Get
        Set(value As Double)
            ' Every assignment revalidates, including the one in the constructor and the one in
            ' Clone.
            _Partial_SF_Fatigue = value
            Validate()
        End Set
    End Property
    Public Property Partial_SF_FatigueUI As UIEntry = New UIEntry(Me, NameOf(Partial_SF_Fatigue),
                                                             UITypes.DoubleU, Unit.None.Places2,
                                                             "PartialSF",
                                                             "Recomended value for partial factor is 10 per Eqn 8.17") With {.Description = "Recomended value for partial factor is 10 per Eqn 8.17"}
    ''' <summary>
    ''' The single category number that every S-N call uses (Fat_Amin, Fat_Awo, Fat_a_list,
    ''' Setup_Full_a, F). The per-element FatCat_List appears only in the report tables. It is set
    ''' by Find_Category or by FileIO.
    ''' </summary>
    Public Property Category As Integer
    Public Property CICIND_Cat As New ClsCICINDCategory_Collection

    ''' <summary>
    ''' The lists below are parallel: index i is the i-th riser element in FEA order, followed by
    ''' one grade entry added by Setup_Lists. They are held as Object so they can feed table columns
    ''' directly; reads convert them back to Double.
    ''' </summary>
    Private Property Un_list As New List(Of Object)
    Private Property D_list As New List(Of Object)
    Private Property MM_list As New List(Of Object)
    Private Property TT_list As New List(Of Object)
    Private Property Zelevs As New List(Of Object)
    Private Property Zelevs_ft As New List(Of Object)
    Private Property Fyt_list As New List(Of Object)
    Private Property I_List As New List(Of Object)
    ''' <summary>
    ''' Looked up in the shared code dictionary on every access. It supplies Fn, Vcr, Syn, the
    ''' lock-in limits and the full-path matrices.
    ''' </summary>
    Private ReadOnly Property Vortex As Vortex_CICIND10
        Get
            Return CType(Codes().DictionaryVortex("Code_Vortex_CICIND10"), Vortex_CICIND10)
        End Get
    End Property
    Private Property FatCat_List As New List(Of Object)
    Public ReadOnly Property CategoryHelp() As List(Of String)
        Get
            Return {"The fatigue categories should be taken from CICIND Figure 8.4 based upon the type of construction.  Since there may be multiple categories that apply to a stack, the user has the option of entering multiple categories for the stack.  The assumption is that the elevations are entered from top to bottom in decreasing value.  The categories apply from the elevation listed down to the next elevation (or 0 if no elevation is entered on the subsequent row).  Here are some typical construction categories, with a lower category being a more conservative value:",
                "",
                "Category" & vbTab & vbTab & "Description",
                "----------" & vbTab & "-------------------------------------------------------------------------------",
                "45" & vbTab & vbTab & "Stack flange with fillet welds",
                "90" & vbTab & vbTab & "Stack flange with full penetration butt welds",
                "80" & vbTab & vbTab & "Butt welds made from one side with Backing Strip with 1:4 slope",
                "71" & vbTab & vbTab & "Butt welds made from one side with Backing Strip with 1:3 slope",
                "50" & vbTab & vbTab & "Butt welds made from one side only "}.ToList
        End Get
    End Property
    ''' <summary>
    ''' The order here sets the order of the inputs in the UI; TyrsLifeUI comes from the base class.
    ''' </summary>
    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            Return New IEntry() {TitleUI, CategoriesUI, TyrsLifeUI, Partial_SF_FatigueUI}
        End Get
    End Property
    Public Overrides Sub Validate()

        ' Errors are cleared first, so a lift analysis returns with no errors at all.
        ClearErrorsAll()

        If IsLiftAnalysis Then Exit Sub
        ValueMeets(NameOf(TyrsLife), TyrsLife, ">", 0, Unit.Time.Years, Header)
        ' The partial factor is tested with "=" against 10 rather than with a lower bound,
        ' matching the recommended value in its UI text.
        ValueMeets(NameOf(Partial_SF_Fatigue), Partial_SF_Fatigue, "=", 10, Unit.Time.Years, Header)

        If CICIND_Cat.HasItems = False Then AddError(NameOf(Categories), "No Fatigue Categories have been entered.", Header)
        ' Errors reported by the category collection itself are merged under the Categories entry.
        GetErrors(CICIND_Cat, NameOf(Categories), Header, True)

    End Sub
#Region "Initialization Routines"
    Public Sub New()
        Partial_SF_Fatigue = 10
        TyrsLife = 50

        CICIND_Cat = New ClsCICINDCategory_Collection
        Code_Fatigue = "Code_Fatigue_CICIND10"
        Header = "Fatigue CICIND 2010"
    End Sub
    ''' <summary>
    ''' Copies the user inputs and takes a clone of the category collection so the copy can be
    ''' edited on its own; base fields go through CloneBase. The computed lists are not copied,
    ''' because Setup_Lists rebuilds them on every analysis.
    ''' </summary>
    Public Shadows Function Clone() As ClsFatigue_CICIND10
        Dim newFatigue As New ClsFatigue_CICIND10
        newFatigue.Title = Title
        newFatigue.Partial_SF_Fatigue = Partial_SF_Fatigue
        newFatigue.TyrsLife = TyrsLife
        newFatigue.CICIND_Cat = CICIND_Cat.Clone
        MyBase.CloneBase(newFatigue)
        Return newFatigue

    End Function
#End Region

    ''' <summary>
    ''' Keys are prefixed with "CICIND10."; the defaults given for LIFE and PARTIAL_SF_FATIGUE match
    ''' the constructor, while CATEGORY has none.
    ''' </summary>
    Public Overrides Sub FileIO(prefix As String) Implements IFatigueStandard.FileIO
        prefix += "CICIND10."
        LineIO(prefix & "CATEGORY", Category)
        LineIO(prefix & "LIFE", TyrsLife, 50)
        LineIO(prefix & "PARTIAL_SF_FATIGUE", Partial_SF_Fatigue, 10)

        CICIND_Cat.FileIO(prefix)
    End Sub
#Region "Local Functions"

#Region "Vortex"
    ''' <summary>
    ''' Stack height scaled by the Flex3 metric factor; Fat_V0 and the report pass it to Wind.V to
    ''' get the wind speed at the top.
    ''' </summary>
    Private Function H() As Parameter
        Return New Parameter("h", "Height from Grade to Top of Chimney", StackHt() * Unit.Elevation.Flex3.Metric_Per_English, Unit:=Unit.Length.Ft_m_3places)
    End Function
    ''' <summary>
    ''' The spread of the wind speed distribution, taken as 0.2 times the speed at the stack top;
    ''' both Fat_Nn and Mfull use it.
    ''' </summary>
    Private Function Fat_V0() As Double
        Dim vortexWind = Vortex.Wind

        Dim VH = vortexWind.V(H)

        Return 0.2 * VH

    End Function
    ''' <summary>
    ''' Lower edge of the lock-in wind band, as a fraction of the critical speed Vcr.
    ''' </summary>
    Private Function Fat_V1() As Double
        Return Vortex.Vzero_Lwr * Vortex.Vcr

    End Function
    ''' <summary>
    ''' Upper edge of the lock-in wind band, as a fraction of Vcr.
    ''' </summary>
    Private Function Fat_V2() As Double
        Return Vortex.Vzero_Upr * Vortex.Vcr

    End Function
    ''' <summary>
    ''' Cycles in the design life, from the fraction of wind between V1 and V2. Example: T=50, fn=1,
    ''' V0=10, V1=8, V2=12 gives exp(-0.64)-exp(-1.44)=0.527-0.237=0.290, so 31.5e6·50·1·0.290 ≈
    ''' 4.57e8. A narrow band is floored at 200·T, which is 10,000 for T=50.
    ''' </summary>
    Private Function Fat_Nn() As Double
        Dim V0 As Double = Fat_V0()
        Dim V1 As Double = Fat_V1()
        Dim V2 As Double = Fat_V2()
        Dim retval = 31500000 * TyrsLife * Vortex.Fn * (Math.Exp(-V1 ^ 2 / V0 ^ 2) - Math.Exp(-V2 ^ 2 / V0 ^ 2))
        If retval < 200 * TyrsLife Then retval = 200 * TyrsLife
        Return retval
    End Function
    ''' <summary>
    ''' Stress range at N cycles from a two-slope S-N line in log space. Slope -1/3 passes through
    ''' (2e6, FatCat). Past Nwo the line continues from Swo with slope -1/5, and N is capped at 1e8.
    ''' Example with FatCat 90: N=2e6 gives 90; Nwo gives 90·(0.4)^(1/3) ≈ 66.3; 1e8 gives
    ''' 66.3·(0.05)^0.2 ≈ 36.4.
    ''' </summary>
    Private Function Fat_Ssr(N As Double, FatCat As Double) As Double
        Dim Nd As Double = 2 * 10 ^ 6
        Dim md As Double = -1 / 3
        Dim Sd As Double = Math.Log10(FatCat) - md * Math.Log10(Nd)
        Dim nwoValue As Double = Nwo
        ' Swo is the range at the knee, so the upper branch starts where the lower one ends and
        ' the curve has no jump.
        Dim Swo As Double = (nwoValue) ^ (md) * 10 ^ Sd

        If N >= Nwo Then
            Dim mc As Double = -0.2
            ' Above 1e8 cycles the range stays at the 1e8 value, which is what Fat_Amin reads.
            If N > 10 ^ 8 Then N = 10 ^ 8
            Dim Sd1 As Double = Math.Log10(Swo) - mc * Math.Log10(nwoValue)
            Return N ^ mc * 10 ^ Sd1
        Else
            Dim ma As Double = -1 / 3
            Return N ^ ma * 10 ^ Sd
        End If
    End Function
    ''' <summary>
    ''' The parameter shadows the class constant; callers pass the constant. The amplitude is half
    ''' the range, so about 33.2 for category 90.
    ''' </summary>
    Private Function Fat_Awo(Nwo As Double, FatCat As Double) As Double
        Return 1 / 2 * Fat_Ssr(Nwo, FatCat)

    End Function
    ''' <summary>
    ''' The lowest stress amplitude in the grid, half the range at 1e8 cycles (about 18.2 for
    ''' category 90).
    ''' </summary>
    Private Function Fat_Amin(FatCat As Double) As Double
        Return 1 / 2 * Fat_Ssr(10 ^ 8, FatCat)

    End Function
    ''' <summary>
    ''' Exponent matching the two S-N slopes: 5 past the knee, 3 below it. N is an Integer here,
    ''' compared with the Double constant.
    ''' </summary>
    Public Function Fat_K(N As Integer) As Double
        If N > Nwo Then
            Return 5
        Else
            Return 3
        End If
    End Function
    ''' <summary>
    ''' Stress grid for the reduced path, from Fat_Amin up to the yield stress of elevation zi in
    ''' steps of one hundredth of that span. Example: fy=235 and Amin=18.2 give a step of 2.168.
    ''' Fat_f and Fat_Mn read indices 0 to 99 only.
    ''' </summary>
    Private Function Fat_a_list(zi As Integer) As List(Of Object)
        Dim FatgCatgy As Double
        Dim Fytz As Double
        Dim Ai As Double
        Dim Aincr As Double

        FatgCatgy = Category
        Fytz = Fyt_list(zi)
        Ai = Fat_Amin(FatgCatgy)
        Aincr = (Fytz - Ai) / 100

        Dim retval As New List(Of Object)
        For a As Double = Ai To Fytz Step Aincr
            retval.Add(a)
        Next
        Return retval
    End Function
    ''' <summary>
    ''' Standard deviation of stress for the full path, at elevation ii and wind column kk. The top
    ''' deflection Full_Syn(0,kk) times (2π·fn)² gives the inertial load, and it is divided by twice
    ''' the inertia at ii. S1 is the trapezoidal moment of that load about ii, summed over every
    ''' segment above ii using the diameter at ii. The result is scaled down by 1e6.
    ''' </summary>
    Private Function San(ii As Integer, kk As Integer) As Double 'Eqn 8.16
        Dim Fn1 As Double
        Dim S1 As Double

        ' Row 0 is the top element, which has nothing above it, so its moment and stress are zero.
        If ii = 0 Then Return 0

        Dim slength As Double = I_List(ii)
        Fn1 = Full_Syn(0, kk) * (2 * Math.PI * Vortex.Fn) ^ 2 / (2 * slength)

        S1 = 0
        ' Lists run top-down, so j-1 is the node above j; each segment's lever arm is measured
        ' from the reference height zref.
        For j = ii To 1 Step -1
            Dim massN As Double = MM_list(j)
            Dim mmi As Double = MM_list(j - 1)
            Dim diam As Double = D_list(ii)
            Dim unN As Double = Un_list(j)
            Dim unminus As Double = Un_list(j - 1)
            Dim zn As Double = Zelevs(j)
            Dim zminus As Double = Zelevs(j - 1)
            Dim zref As Double = Zelevs(ii)

            S1 += 1 / 2 * (massN * unN * (zn - zref) + mmi * unminus * (zminus - zref)) * (zminus - zn) * diam

        Next

        Return Fn1 * S1 / 10 ^ 6
    End Function
#End Region

#Region "Full_Matricies Setup"
    ''' <summary>
    ''' Reallocates Full_San and fills every cell from San. Setup_Full_Syn and Setup_Lists must have
    ''' run first, since San reads Full_Syn and the lists.
    ''' </summary>
    Private Function Setup_Full_San() As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix
        Full_San = New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(Rows, Cols)
        For i = 0 To Rows - 1
            For k = 0 To Cols - 1
                Full_San(i, k) = San(i, k)
            Next
        Next
        Return Full_San
    End Function
    ''' <summary>
    ''' Fills only row 0 of Full_Syn, one value per wind column: the vortex Yn divided by Kpn times
    ''' the top mode shape. The value is zero when that product is near zero, which avoids dividing
    ''' by zero. Needs Full_Syn allocated as 1×Cols by Setup_Full_Matricies.
    ''' </summary>
    Private Function Setup_Full_Syn() As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix
        Dim VsNv As Double
        Dim rowIndex As Integer

        '' Find Syn
        For Vindex = 0 To Cols - 1
            rowIndex = 0
            VsNv = Un_list(rowIndex)
            If IsZero(Vortex.Full_Kpn(0, Vindex) * VsNv) Then
                Full_Syn(rowIndex, Vindex) = 0
            Else
                ' Syn as per Eqn C3.3.12
                Full_Syn(rowIndex, Vindex) = (Vortex.Full_Yn(rowIndex, Vindex)) / (Vortex.Full_Kpn(0, Vindex) * VsNv)
            End If
            If rowIndex = Vortex.Full_Yn.RowCount - 1 Then Full_Syn(rowIndex, Vindex) = Full_Syn(rowIndex - 1, Vindex)
        Next
        Return Full_Syn
    End Function
    ''' <summary>
    ''' Sizes the full-path matrices from the vortex model. Full_a is sized separately in
    ''' Setup_Full_a.
    ''' </summary>
    Private Sub Setup_Full_Matricies()
        Rows = Vortex.Rows + 1
        Cols = Vortex.Full_F.ColumnCount
        Full_Syn = New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(1, Cols)
        Full_San = New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(Rows, Cols)
        Full_Mz = New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(Rows, Cols)
    End Sub

#End Region

#Region "Full_Mz & Val Max"
    ''' <summary>
    ''' Each cell below the top is the partial factor times Mfull for that elevation and wind
    ''' column; the top row stays 0, consistent with San.
    ''' </summary>
    Private Function Setup_Full_Mz() As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix
        For Vindex = 0 To Cols - 1
            For Zindex = 0 To Rows - 1
                If Zindex = 0 Then Full_Mz(Zindex, Vindex) = 0 : Continue For
                Full_Mz(Zindex, Vindex) = Partial_SF_Fatigue * Mfull(Zindex, Vindex)
            Next
        Next
        Return Full_Mz
    End Function
    ''' <summary>
    ''' Starting from 0 means a matrix with no positive value yields 0, which is a PASS.
    ''' </summary>
    Private Function Setup_Full_Mz_max() As Double
        Full_Mz_Val = 0
        For Vindex = 0 To Full_Mz.ColumnCount - 1
            For Zindex = 0 To Full_Mz.RowCount - 1
                If Full_Mz(Zindex, Vindex) > Full_Mz_Val Then Full_Mz_Val = Full_Mz(Zindex, Vindex)
            Next
        Next
        Return Full_Mz_Val
    End Function
#End Region

#Region "F"
    ''' <summary>
    ''' Damage density at stress level i for the reduced path: 2e-7·(a/Awo)^n times the Rayleigh
    ''' density a/s²·exp(-a²/2s²). n is 5 below Awo and 3 at or above it, following the S-N slopes.
    ''' It returns 0 where the stress deviation is near zero (row 0).
    ''' </summary>
    Private Function Fat_f(ByVal i As Integer, ByVal Zi As Integer) As Double 'Where i=0 to 99
        Dim Akz As Double
        Dim ni As Double
        Dim Awo As Double
        Dim skz As Double

        ' Fat_a_list rebuilds the whole grid on every call, so Fat_f_list builds it 100 times per
        ' elevation.
        Akz = Fat_a_list(Zi)(i)

        Awo = Fat_Awo(Nwo, Category)

        ' Fat_San is divided by 1e6 here, the same scaling Fat_San_List uses for the report.
        skz = Math.Abs(Fat_San(Zi)) / 10 ^ 6

        If IsZero(Fat_San(Zi)) Then Return 0
        If Akz < Fat_Awo(Nwo, Category) Then
            If Akz < 10 ^ 7 Then
                ni = 5
            Else
                ni = 5
            End If
        Else
            ni = 3
        End If
        Return (2 * 10 ^ -7 * (Akz / (Fat_Awo(Nwo, Category))) ^ ni * (Akz / (skz ^ 2)) * Math.Exp((-1 * Akz ^ 2) / (2 * skz ^ 2)))

    End Function
    ''' <summary>
    ''' The density at each of the 100 grid levels, index-aligned with Fat_a_list for the trapezoid
    ''' sum in Fat_Mn.
    ''' </summary>
    Private Function Fat_f_list(Zi As Integer) As List(Of Object)
        Dim retval As New List(Of Object)
        For a As Integer = 0 To 99
            retval.Add(Fat_f(a, Zi))
        Next
        Return retval
    End Function
    ''' <summary>
    ''' Miner sum at one elevation: the trapezoidal integral of the density over the stress grid,
    ''' times the cycle count Nn. Example segment: 0.5·(1.0e-9+1.2e-9)·2.0 = 2.2e-9, and times Nn =
    ''' 4.57e8 that gives about 1.0.
    ''' </summary>
    Private Function Fat_Mn(Zi As Integer) As Double
        Dim retval As Double = 0
        Dim aList As List(Of Object) = Fat_a_list(Zi)
        Dim fList As List(Of Object) = Fat_f_list(Zi)
        Dim Nn As Double = Fat_Nn()
        For i As Integer = 0 To 98
            Dim ai As Double = aList(i)
            Dim aiplus As Double = aList(i + 1)
            Dim fi As Double = fList(i)
            Dim fiplus As Double = fList(i + 1)
            retval += Nn * 0.5 * (fi + fiplus) * (aiplus - ai)
        Next
        Return retval
    End Function
    ''' <summary>
    ''' One factored sum per list entry, including the appended grade entry; Fatigue_Reduced fails
    ''' if any entry exceeds 1.
    ''' </summary>
    Private Function Fat_Mn_List() As List(Of Object)
        Dim retval As New List(Of Object)
        For zi As Integer = 0 To Un_list.Count - 1
            retval.Add(Fat_Mn(zi) * Partial_SF_Fatigue)
        Next
        Return retval
    End Function
    ''' <summary>
    ''' Standard deviation of stress at elevation i for the reduced path. Each segment above i adds
    ''' its trapezoidal inertial moment times d/(2I), which turns the moment into an extreme-fibre
    ''' stress. The sum is scaled by Vortex.Syn and (2π·fn)². Callers take the absolute value and
    ''' divide by 1e6.
    ''' </summary>
    Private Function Fat_San(i As Integer) As Double
        Dim retval As Double = 0
        If i = 0 Then
            Return 0
        Else
            For j As Integer = i To 1 Step -1
                Dim zminus As Double = Zelevs(j - 1)
                Dim zn As Double = Zelevs(j)
                Dim zref As Double = Zelevs(i)
                Dim unminus As Double = Un_list(j - 1)
                Dim unN As Double = Un_list(j)
                Dim massMinus As Double = MM_list(j - 1)
                Dim massN As Double = MM_list(j)
                Dim diam As Double = D_list(j)
                Dim inertia As Double = I_List(j)
                retval += 0.5 * (massMinus * unminus * (zminus - zref) + massN * unN * (zn - zref)) * (zminus - zn) * diam / (2 * inertia)
            Next
            retval = retval * Vortex.Syn * (2 * Math.PI * Vortex.Fn) ^ 2
            Return retval
        End If
    End Function
    ''' <summary>
    ''' Values for the San column of the summary table, on the same absolute, 1e6-scaled basis as
    ''' Fat_f.
    ''' </summary>
    Private Function Fat_San_List() As List(Of Object)
        Dim retval As New List(Of Object)
        For zi As Integer = 0 To Un_list.Count - 1
            retval.Add(Math.Abs(Fat_San(zi)) / 10 ^ 6)
        Next
        Return retval
    End Function
    ''' <summary>
    ''' Full-path counterpart of Fat_f. It reads a from Full_a and s from Full_San column V, which
    ''' is already scaled, and applies the same density and 5/3 exponent split around Awo.
    ''' </summary>
    Private Function F(i As Integer, zi As Integer, V As Integer) As Double
        '' Category = Based on the CICIND table listed in manual (this is function of the type of construction)
        '' a(k,z) = is the stress value, taken from the prepared stress increments for the elevation
        '' s(k,z) = is the standard deviation of the stress with eq C4.8
        '' fyt(z) = is the yield stress of the material used (function of z)

        '' so, fkz is going to be a function of k (or i in this case), z and V

        Dim nk As Double
        Dim skz As Double
        Dim ak As Double
        nk = 3
        Dim Awo = Fat_Awo(Nwo, Category)

        ak = Full_a(zi, i)

        ' The top row of Full_San is zero; returning here avoids dividing by s².
        If IsZero(Full_San(zi, V)) Then Return 0

        skz = Full_San(zi, V)
        If ak < Awo Then
            If Full_a(zi, CInt(ak)) < 10 Then
                nk = 5
            Else
                nk = 5
            End If
        Else
            nk = 3
        End If
        Return 2 * 10 ^ -7 * (ak / Awo) ^ nk * (ak / (skz ^ 2)) * Math.Exp(-1 * ak ^ 2 / (2 * skz ^ 2))

    End Function
#End Region

#Region "Mfull"
    ''' <summary>
    ''' Trapezoidal integral of F over the 100 stress levels of Full_a for elevation zi and wind
    ''' column kk. Setup_Full_a and Setup_Full_San must already be filled.
    ''' </summary>
    Private Function Mfull_sub(ByVal zi As Integer, ByVal kk As Integer) As Double
        Dim retval As Double
        Dim f1 As Double
        Dim f2 As Double        'THIS MUST EQUAL f(i+1)
        Dim ai As Double
        Dim aiplus As Double

        retval = 0
        For i = 0 To 98
            f1 = F(i, zi, kk)
            f2 = F(i + 1, zi, kk)
            ai = Full_a(zi, i)
            aiplus = Full_a(zi, i + 1)
            retval += 1 / 2 * (f1 + f2) * (aiplus - ai)
        Next
        Return retval
    End Function
    ''' <summary>
    ''' Evenly spaced levels aMin + k·incr for k = 0 to 99, so the last level is one step below
    ''' yield. Example: fy=235 and aMin=18.2 end at 18.2+99·2.168 ≈ 232.8. Yield is read into a
    ''' Single before use.
    ''' </summary>
    Private Sub Setup_Full_a()

        Full_a = New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(Rows, AInt)

        For zi = 0 To Rows - 1
            Dim fytZ As Single = Fyt_list(zi)

            Dim aMin As Double = Fat_Amin(Category)
            Dim aIncr As Double = (fytZ - aMin) / 100

            Dim counter As Integer = 0
            For Aind = 0 To 99
                Full_a(zi, counter) = aMin + aIncr * Aind
                counter += 1
            Next
        Next

    End Sub


    ''' <summary>
    ''' Miner sum for one cell. A left Riemann sum of the wind density 2v/V0²·exp(-v²/V0²) over
    ''' Vortex.Full_V_Range is weighted by the stress integral CnFull, then multiplied by NnFull.
    ''' CnFull does not depend on the wind speed, so it is computed once outside the loop. The
    ''' function name serves as the accumulator.
    ''' </summary>
    Private Function Mfull(ByVal zi As Integer, ByVal kk As Integer) As Double
        '' Equation C4.2
        '' Mfull = Summation(fv(z,k)*aincr)*Cn*Nn
        '' fv(z,k) is the function f(z)
        '' aincr is the stress increment = (Fyt - Amin) / 100

        ''                   2*Vs(V)
        '' f(Vhc) = ------------------- * exp(-Vs(V)^2/V0^2)
        ''                   V0^2

        Dim CnFull As Double
        Dim NnFull As Double

        Mfull = 0

        ' Total cycles at the structure's frequency; unlike Fat_Nn there is no lock-in fraction or
        ' 200·T floor, since the loop below supplies the wind-speed weighting.
        NnFull = 3.15 * 10 ^ 7 * TyrsLife * Vortex.Fn

        CnFull = Mfull_sub(zi, kk)
        Dim V0 As Double = Fat_V0()
        For vs = 0 To Vortex.Full_V_Range.Count - 2
            Dim Vsv As Double = Vortex.Full_V_Range(vs)
            Dim Vsvplus As Double = Vortex.Full_V_Range(vs + 1)

            Mfull += (2 * Vsv / V0 ^ 2 * Math.Exp(-Vsv ^ 2 / V0 ^ 2)) * CnFull * (Vsvplus - Vsv)

        Next
        Mfull *= NnFull


    End Function

#End Region

#Region "Setup Lists"
    ''' <summary>
    ''' Rebuilds every parallel list from FEA.RisElems, converting to the metric values the formulas
    ''' expect. Elevation, diameter, yield (to the MPa scale), inertia (reported as m^4) and mass
    ''' per length are converted; the mode shape comes from DynMode at the same index. Then one
    ''' grade row is appended. Example: three elements give lists of four entries.
    ''' </summary>
    Private Sub Setup_Lists()
        Un_list.Clear()
        D_list.Clear()
        TT_list.Clear()
        MM_list.Clear()
        Zelevs.Clear()
        Zelevs_ft.Clear()
        Fyt_list.Clear()
        FatCat_List.Clear()
        I_List.Clear()
        For i = 0 To FEA.RisElems.Count - 1

            Dim el = FEA.RisElems(i)
            Dim elev As Double = el.Elevation
            Dim elevbot As Double = FEA.RisElems.ElBot(el)

            Zelevs.Add(elev * Unit.Elevation.Flex3.Metric_Per_English)
            Zelevs_ft.Add(el.Elevation)
            Un_list.Add(DynMode.NormalizedModeShapeList(i))
            D_list.Add(el.WindOD * Unit.Length.Ft_m_3places.Metric_Per_English)
            TT_list.Add(el.Thick(FEA.Config.Corroded))
            Fyt_list.Add(el.Fy(FEA.Config.IsHot) * Unit.Stress.Psi_KPa.Metric_Per_English / 1000)
            Dim ifl = el.MomOfInertia(FEA.Config.Corroded)
            I_List.Add(ifl * 25.4 ^ 4 / 10 ^ 12)
            Dim mass = FEA.RisMasses.Avg_Weight_of_RisElem(el, FEA.RisElems, FEA.Config.Corroded) * Unit.Weight.LbPerFt_KgPerm.Metric_Per_English
            MM_list.Add(mass)

            ' The category is looked up with the element's unconverted elevation, not the metric
            ' value stored in Zelevs.
            Dim fc = CICIND_Cat.FindCat(elev)
            FatCat_List.Add(fc)
        Next
        ' Requires at least one element, since the grade row copies the last element's properties.
        Dim endRow As Integer = D_list.Count - 1

        ' The grade row has elevation 0 and zero mode shape, so the segment sums reach the base
        ' with that segment's properties taken from the lowest element.
        Zelevs.Add(0)
        Zelevs_ft.Add(0)
        Un_list.Add(0)
        D_list.Add(D_list(endRow))
        TT_list.Add(TT_list(endRow))
        Fyt_list.Add(Fyt_list(endRow))
        I_List.Add(I_List(endRow))
        MM_list.Add(MM_list(endRow))
        FatCat_List.Add(FatCat_List(endRow))


    End Sub
#End Region

    Private Function Wind() As ClsWind_CICIND10
        Return Vortex.Wind

    End Function
    ''' <summary>
    ''' Column of the primary load typed "Vortex Fatigue"; LoadCase and LoadNum read its description
    ''' and number.
    ''' </summary>
    Private Function LoadColumn() As Integer
        Return PrimaryLoads.Find_LoadType_Index("Vortex Fatigue")
    End Function
    Private Function LoadCase() As String
        Return PrimaryLoads(LoadColumn).Desc_Long
    End Function
    Private Function LoadNum() As Integer
        Return PrimaryLoads(LoadColumn).Number
    End Function

#End Region

#Region "Fatigue Stresses"
    ''' <summary>
    ''' The reduced path is handed the current FEA model; the full path uses whatever FEA is already
    ''' set.
    ''' </summary>
    Public Overrides Function FatigueStresses(TOCLevel As Integer) As OutputResult Implements IFatigueStandard.FatigueStresses
        If Vortex.Use_Full Then
            Return Fatigue_Full(TOCLevel, RiserSelected)
        Else
            Return Fatigue_Reduced(TOCLevel, RiserSelected, FEA)
        End If
    End Function
    ''' <summary>
    ''' Builds the input parameters shown ahead of both reports, in display order. It calls Fat_V0,
    ''' Fat_V1, Fat_V2 and Fat_Nn, so the printed values are the ones the reduced sums use.
    ''' </summary>
    Private Function Fatigue_Common() As ClsOutput_Collection

        Dim pb1 As New Parameter(Html.Subscript("V", "b"), "Basic Wind Speed, 10 min mean wind speed @ 10 m above grade", Wind().Vb.mps, Unit:=Unit.Velocity.Mph_mPers)
        Dim pH As New Parameter(Html.Subscript("V", "h"), "Wind Speed at top of Stack", Wind.V(H), Unit:=Unit.Velocity.Mph_mPers)
        Dim pTyrsLife As New Parameter("T", "Fatigue Life of Chimney (Entered by User)", TyrsLife, Unit.Time.Years, "ENGLISH")
        Dim pFn As New Parameter(Html.Subscript("f", "n"), "Frequency of Structure", Vortex.Fn, Unit:=Unit.Dynamic.Hz)
        Dim pD As New Parameter("d", "Average diameter", Vortex.D1, Unit:=Unit.Length.Ft_m_3places)
        Dim pSt As New Parameter("St", "Strouhal Number", Vortex.St, Unit:=Unit.None.Places3)
        Dim pVcr As New Parameter(Html.Subscript("V", "cr"), $"Critical Wind Speed: {pFn}•{pD}/{pSt}", Vortex.Vcr, Unit:=Unit.Velocity.Mph_mPers)
        Dim pMon As New Parameter(Html.Subscript("M", "on"), "Equiv mass per unit length [Eqn 7.35]", Vortex.Mon, Unit:=Unit.Weight.LbPerFt_KgPerm)
        Dim pAirDen As New Parameter(Html.Subscript("ρ", "a"), "Air Density", Vortex.AirDens, Unit:=Unit.Density.Pcf_kcm_4places)

        Dim pBs As New Parameter(Html.Subscript("ξ", "s"), "Structural Damping Ratio", Vortex.Bs, Unit:=Unit.None.Places4)
        Dim pScn As New Parameter(Html.Subscript("S", "cn"), $"Scruton Number: 4•π•{pMon}•{pBs}/({pAirDen}•{pD.Superscript("2")}) [Eqn 7.34]", Vortex.Scn, Unit:=Unit.None.Places2)

        Dim pKao As New Parameter(Html.Subscript("<K", "a0") & ">", $"{Html.Subscript("K", "ao")} For Upr/Lwr limits For cross-wind vib: {pScn}/(4•π•{Html.Subscript("K", "an")})", Vortex.Kao_line, Unit:=Unit.None.Places2)

        Dim pV0 As New Parameter(Html.Subscript("V", "0"), $"Std Dev of Wind Distribution Function: 0.2*{pH} [Eqn 8.14]", Fat_V0, Unit:=Unit.Velocity.Mph_mPers)
        Dim pV1 As New Parameter(Html.Subscript("V", "1"), $"Lower Limit for cross wind vib: Use {pKao} & Fig C3.3.4", Fat_V1, Unit:=Unit.Velocity.Mph_mPers)
        Dim pV2 As New Parameter(Html.Subscript("V", "2"), $"Upper Limit for cross wind vib: Use {pKao} & Fig C3.3.4", Fat_V2, Unit:=Unit.Velocity.Mph_mPers)
        Dim strV1 = $"-{pV1.Superscript("2")}/{pV0.Superscript("2")}"
        Dim strV2 = $"-{pV2.Superscript("2")}/{pV0.Superscript("2")}"
        Dim pNn As New Parameter(Html.Subscript("N", "n"), $"Cycles: 3.15E7•{pTyrsLife}*{pFn}•({Html.Superscript("e", strV1)}-{Html.Superscript("e", strV2)}) [Eqn 8.13]", Fat_Nn, Unit:=Unit.Scientific.Places2)

        Return New ClsOutput_Collection From
            {pb1, pH, pTyrsLife, pFn, pD, pSt, pVcr, pMon, pAirDen, pBs, pScn, pKao, pV0, pV1, pV2, pNn}

    End Function
    ''' <summary>
    ''' Runs only when the mode has non-zero deflection; otherwise it returns an empty report marked
    ''' PASS. Each call points this object and the vortex model at _FEA and appends DynMode to the
    ''' vortex model's mode list.
    ''' </summary>
    Public Function Fatigue_Reduced(TOCLevel As Integer, ByVal RiserSelected As ClsRiser, _FEA As ClsRisFEA) As OutputResult
        Dim fOutput As New ClsOutput_Collection
        Dim title1 As String = RiserSelected.Name
        Dim passfail As String = "PASS"

        If DynMode.Deflection.Inches.IsNotZero Then

            Me.FEA = _FEA
            Vortex.FEA = _FEA
            Vortex.FEA.DynModes.Add(DynMode)

            Setup_Lists()
            ' The sums are computed once and the clone feeds both the pass check and the table.
            ' The first value above 1 marks FAIL, and the loop stops there.
            Dim Fat_Mn_Lst = List_Clone(Fat_Mn_List())
            For i As Integer = 0 To Fat_Mn_Lst.Count - 1
                Dim mnValue As Double = Fat_Mn_Lst(i)

                If mnValue > 1 Then passfail = "FAIL" : Exit For
            Next

            fOutput.AddBlank()
            fOutput.AddHdr(TOCLevel, $"{title1}Fatigue Analysis per CICIND 2010",
                                         $"{title1}Fatigue Analysis",
                                         "Ref CICIND 2010 'Model Code for Steel Chimneys' (Para 8.5.2)",
                                         passfail)
            fOutput.AddBlank()
            If UnitsGlobal = "ENGLISH" Then
                fOutput.AddLine("Note: This analysis will show mostly metric units to be consistent with the CICIND formulas.")
                fOutput.AddBlank()
            End If


            fOutput.Add(Fatigue_Common())

            ' Recomputed here only for display; every column is built from the same lists, so all
            ' rows line up with the grade row included.
            Dim fSan As List(Of Object) = List_Clone(Fat_San_List())
            Dim tableSummary = New Reports.Add.ClsTableData(Me, TOCLevel + 1, $"{title1}Fatigue Analysis Summary",
                                                    $"{title1}Fatigue Analysis Summary",
                                                    $"Partial Safety Factor = {Partial_SF_Fatigue}")

            tableSummary.Cols.AddCol(Z.Parameter, Unit_Sys:=Unit.Elevation.Places3, Justify_Num:=2, Justify_Hdr:=1, Rows:=List_Clone(Zelevs), _Unit_Input:="METRIC", _Unit_Output:="METRIC")
            tableSummary.Cols.AddCol(Category1.Parameter, Unit_Sys:=Unit.None.Places0, Justify_Num:=1, Justify_Hdr:=1, Rows:=List_Clone(FatCat_List), _Unit_Input:="NONE", _Unit_Output:="NONE")
            tableSummary.Cols.AddCol(Fyt.Parameter, Unit_Sys:=Unit.Stress.Ksi_Mpa.Places2, Justify_Num:=2, Justify_Hdr:=1, Rows:=List_Clone(Fyt_list), _Unit_Input:="METRIC", _Unit_Output:="METRIC")
            tableSummary.Cols.AddCol(Un.Parameter, Unit_Sys:=Unit.None.Places3, Justify_Num:=2, Justify_Hdr:=1, Rows:=List_Clone(Un_list), _Unit_Input:="NONE", _Unit_Output:="NONE")
            tableSummary.Cols.AddCol(D.Parameter, Unit_Sys:=Unit.Elevation.Places3, Justify_Num:=2, Justify_Hdr:=1, Rows:=List_Clone(D_list), _Unit_Input:="METRIC", _Unit_Output:="METRIC")
            tableSummary.Cols.AddCol(M.Parameter, Unit_Sys:=Unit.Weight.LbPerFt_KgPerm, Justify_Num:=2, Justify_Hdr:=1, Rows:=List_Clone(MM_list), _Unit_Input:="METRIC", _Unit_Output:="METRIC")
            tableSummary.Cols.AddCol(MomI.Parameter, "m^4", Unit_Sys:=Unit.Scientific.Places2, Justify_Num:=2, Justify_Hdr:=1, Rows:=List_Clone(I_List), _Unit_Input:="METRIC", _Unit_Output:="METRIC")
            tableSummary.Cols.AddCol(San.Parameter, Unit_Sys:=Unit.Stress.Ksi_Mpa.Places2, Justify_Num:=2, Justify_Hdr:=1, Rows:=fSan, _Unit_Input:="METRIC", _Unit_Output:="METRIC")
            tableSummary.Cols.AddCol(Mn.Parameter, Unit_Sys:=Unit.Unity.Places3, Justify_Num:=2, Justify_Hdr:=1, Rows:=Fat_Mn_Lst, _Unit_Input:="NONE", _Unit_Output:="NONE")

            tableSummary.Notes.Add2Col(Z, Fyt, Un, D, M, MomI, San, Mn)
            tableSummary.Notes.AddLine($"{Category1.Parameter}: {Category1.Description}")

            fOutput.Add(tableSummary.Output())
            tableSummary = Nothing
        End If
        Return New OutputResult(fOutput, passfail)
    End Function
    ''' <summary>
    ''' Runs only when the mode deflection is positive; otherwise passfail stays empty. The setup
    ''' calls must keep this order, because each reads what the one before filled.
    ''' </summary>
    Public Function Fatigue_Full(TOCLevel As Integer, ByVal RiserSelected As ClsRiser) As OutputResult
        Dim fOutput As New ClsOutput_Collection
        Dim passfail As String = ""
        If DynMode.Deflection.Inches > 0 Then

            Setup_Lists()
            Setup_Full_Matricies()
            Setup_Full_Syn()

            Setup_Full_San()

            Setup_Full_a()

            Setup_Full_Mz()

            Setup_Full_Mz_max()

            ' The largest cell decides the result, so one failing elevation and wind fraction
            ' fails the whole stack.
            If Full_Mz_Val > 1 Then passfail = "FAIL" Else passfail = "PASS"

            fOutput.AddBlank()
            fOutput.AddHdr(TOCLevel, $"{RiserName}Fatigue Analysis per CICIND 2010",
                                     $"{RiserName}Fatigue Analysis",
                                     "Ref CICIND 2010 'Model Code for Steel Chimneys' (Commentary 4)",
                                     passfail)
            fOutput.AddBlank()
            If UnitsGlobal = "ENGLISH" Then
                fOutput.AddLine("Note:  This analysis will show mostly metric units to be consistent with the CICIND formulas.")
                fOutput.AddBlank()
            End If

            fOutput.Add(Fatigue_Common())

            Dim TableParameters = New Reports.Add.ClsTableData(Me, TOCLevel, $"{RiserName}Fatigue Analysis Parameters",
                                                       $"{RiserName}Fatigue Analysis Parameters")


            ' The same metric elevations appear twice, once output in metric and once in English
            ' units.
            TableParameters.Cols.AddCol(Z.Parameter, Unit_Sys:=Unit.Elevation.Places3, Justify_Num:=2, Justify_Hdr:=1, Rows:=List_Clone(Zelevs), _Unit_Input:="METRIC", _Unit_Output:="METRIC")
            TableParameters.Cols.AddCol(Z.Parameter, Unit_Sys:=Unit.Elevation.Places3, Justify_Num:=2, Justify_Hdr:=1, Rows:=List_Clone(Zelevs), _Unit_Input:="METRIC", _Unit_Output:="ENGLISH")
            TableParameters.Cols.AddCol(Category1.Parameter, Unit_Sys:=Unit.None.Places0, Justify_Num:=2, Justify_Hdr:=1, Rows:=FatCat_List, _Unit_Input:="NONE", _Unit_Output:="NONE")
            TableParameters.Cols.AddCol(Fyt.Parameter, Unit_Sys:=Unit.Stress.Ksi_Mpa.Places2, Justify_Num:=2, Justify_Hdr:=1, Rows:=Fyt_list, _Unit_Input:="METRIC", _Unit_Output:="METRIC")
            TableParameters.Cols.AddCol(Un.Parameter, Unit_Sys:=Unit.None.Places3, Justify_Num:=2, Justify_Hdr:=1, Rows:=List_Clone(Un_list), _Unit_Input:="NONE", _Unit_Output:="NONE")
            TableParameters.Cols.AddCol(D.Parameter, Unit_Sys:=Unit.Length.Ft_m_3places, Justify_Num:=2, Justify_Hdr:=1, Rows:=List_Clone(D_list), _Unit_Input:="METRIC", _Unit_Output:="METRIC")
            TableParameters.Cols.AddCol(M.Parameter, Unit_Sys:=Unit.Weight.LbPerFt_KgPerm, Justify_Num:=2, Justify_Hdr:=1, Rows:=List_Clone(MM_list), _Unit_Input:="METRIC", _Unit_Output:="METRIC")
            TableParameters.Cols.AddCol(MomI.Parameter, Html.Superscript("m", "4"), Unit_Sys:=Unit.Scientific.Places2, Justify_Num:=2, Justify_Hdr:=1, Rows:=List_Clone(I_List), _Unit_Input:="METRIC", _Unit_Output:=UnitsGlobal)

            TableParameters.Notes.Add2Col(Z, Fyt, Un, D, M, MomI, San, Mn)
            TableParameters.Notes.AddLine($"{Category1.Parameter}: {Category1.Description}")
            fOutput.Add(TableParameters.Output())
            TableParameters = Nothing

            Dim TableStDev = New Reports.Add.ClsTableData(Me, TOCLevel, $"{RiserName}Std Deviation Defl (Syn)", $"{RiserName}Syn (m): Standard Deviation of Deflection in meters (Eqn C3.3.10)")
            ' One column per wind fraction, headed by the Full_F multiplier of Vcr; only row 0 of
            ' Full_Syn is filled.
            For i As Integer = 0 To Cols - 1
                Dim kk = Format(Vortex.Full_F(0, i), "0.00")
                Dim values = MatrixColumnToList(Full_Syn, i)
                TableStDev.Cols.AddDouble(kk, "*Vcr", Unit.None.Places3, List_Clone(values), "METRIC", UnitsGlobal)
            Next
            fOutput.Add(TableStDev.Output())
            TableStDev = Nothing

            Dim TableSan = New Reports.Add.ClsTableData(Me, TOCLevel, $"{RiserName}Std Deviation Stress (San)", $"{RiserName}San (MPa): Standard deviation of stress (Eqn C4.8)")
            TableSan.Cols.AddCol("z", Unit_Sys:=Unit.Elevation.Places3, Justify_Num:=2, Justify_Hdr:=1, Rows:=List_Clone(Zelevs_ft))
            For i As Integer = 0 To Cols - 1
                Dim kk = Format(Vortex.Full_F(0, i), "0.00")
                Dim values = MatrixColumnToList(Full_San, i)

                TableSan.Cols.AddDouble(kk, "*Vcr", Unit.None.Places2, List_Clone(values), "METRIC", UnitsGlobal)

            Next
            fOutput.Add(TableSan.Output())
            TableSan = Nothing

            Dim TableMz = New Reports.Add.ClsTableData(Me, TOCLevel, $"{RiserName}Miner Number (Mn)", $"{RiserName}Mn: Partial Palmgren-Miner Sum for Mode {DynMode.ModeNum} (Eqn C4.7)", $"Partial Safety Factor = {Partial_SF_Fatigue}")
            TableMz.Cols.AddCol("z", Unit_Sys:=Unit.Elevation.Places3, Justify_Num:=2, Justify_Hdr:=1, Rows:=List_Clone(Zelevs_ft))
            For i As Integer = 0 To Cols - 1
                Dim kk = Format(Vortex.Full_F(0, i), "0.00")
                Dim values = MatrixColumnToList(Full_Mz, i)
                ' Large sums are printed with no decimals to keep the columns narrow; smaller ones
                ' get three places.
                If Full_Mz_Val > 10 Then
                    TableMz.Cols.AddDouble(kk, "*Vcr", Unit.Unity.Places0, List_Clone(values), "NONE", "NONE")
                Else
                    TableMz.Cols.AddDouble(kk, "*Vcr", Unit.Unity.Places3, List_Clone(values), "NONE", "NONE")

                End If

            Next
            fOutput.Add(TableMz.Output())
            TableMz = Nothing
        End If
        Return New OutputResult(fOutput, passfail)
    End Function
#End Region

#Region "Parameters"
    ''' <summary>
    ''' Header and note parameters shared by both report tables.
    ''' </summary>
    Private Function Z() As Parameter
        Return New Parameter("z", "Elevation above grade")
    End Function
    Private Function Category1() As Parameter
        Return New Parameter("Category", "Fatigue Detail Category per Figure 8.4")
    End Function
    Private Function Fyt() As Parameter
        Return New Parameter(Html.Subscript("F", "yt"), "Yield Stress of Material")
    End Function
    Private Function Un() As Parameter
        Return New Parameter(Html.Subscript("u", "n"), "Mode shape at Elevation")
    End Function
    Private Function D() As Parameter
        Return New Parameter("d", "Stack Diameter")
    End Function
    Private Function M() As Parameter
        Return New Parameter("m", "Mass per unit length")
    End Function
    Private Function MomI() As Parameter
        Return New Parameter("I", "Moment of Inertia")
    End Function
    Private Function San() As Parameter
        Return New Parameter(Html.Subscript("σ", "an"), "Standard deviation of Cross-Wind stress [Eqn 8.16]")
    End Function
    Private Function Mn() As Parameter
        Return New Parameter(Html.Subscript("M", "n"), "Palmgren-Miner sum (>1 is a Fail) [Eqn 8.15]")
    End Function

#End Region

    ''' <summary>
    ''' Sets the class-wide Category from the collection entry for TopElev, rounded with CInt. Every
    ''' later S-N calculation in both paths uses this value.
    ''' </summary>
    Public Function Find_Category(TopElev As Double) As Double
        Category = CInt(CICIND_Cat.FindCat(TopElev))
        Return Category
    End Function
End Class

Imports ZalsaDex.Reports.Add
Imports devDept.Geometry

<Serializable>
Public Class ClsEQ_Manual
Inherits EQBase
Implements ISeismicStandard

    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            Return {TitleUI, SpecUI, FtUI, RatioShearUI, RatioVerUI, MethodUI, Fac_Live, Fac_Oper}
        End Get
    End Property

    Public Overrides Sub Validate()
        ClearErrorsAll()
        ' Errors are cleared before the lift check so that a lift analysis shows no errors left
        ' over from an earlier seismic setup.
        If IsLiftAnalysis Then Return      'There are no seismic loads for a lift analysis
        ' Base shear must be positive. The vertical ratio and Ft are not checked here, so zero is
        ' allowed for both.
        ValueMeets("RatioShear", RatioShear, ">", 0, Unit.None.Places3, Header, "", True, False, 0.01)
    End Sub

#Region "Properties"

    'EQ_Manual

    Private _Spec As String
    Private _Ft As Double
    Private _RatioShear As Double
    Private _RatioVer As Double
    Private _Method As String

    Public Property Title As String
    Public Property TitleUI As UIEntry
    Public Property Spec As String  'Optionally used for the user to specify the source of the seismic loading (such as a specific code)
        Get
            Return _Spec
        End Get
        Set(value As String)
            _Spec = value
            ' Every setter re-runs Validate, so the error state always matches the latest value,
            ' including while the constructor assigns the defaults.
            Validate()
        End Set
    End Property
    Public Property SpecUI As UIString   'UI Object for Spec

    Public Property Ft As Double
        Get
            Return _Ft
        End Get
        Set(value As Double)
            _Ft = value
            Validate()
        End Set
    End Property
    Public Property FtUI As UIEntry  'Force applied per the code at the top of the stack (can be zero)  {F_t in NZS 1170.5 Fig.4 or F_vt in ASCE 7-10}

    Public Property RatioShear As Double  'Ratio of Shear at the base to the total dead weight (a Dead load means the load is applied to the center of the mass but does not flex the structure.  The shear force is applied to the center of mass, at the base of the structure (this is NOT the seismic base of the structure)
        Get
            Return _RatioShear
        End Get
        Set(value As Double)
            _RatioShear = value
            Validate()
        End Set
    End Property
    Public Property RatioShearUI As UIEntry
    Public Property RatioVer As Double  'Ratio of vertical load at the base to the total dead weight.  This is simply applied straight down
        Get
            Return _RatioVer
        End Get
        Set(value As Double)
            _RatioVer = value
            Validate()
        End Set
    End Property
    Public Property RatioVerUI As UIEntry

    ''' <summary>
    ''' Calculations only tests for "NZS 1170.5". Any other text, including a blank, is handled as
    ''' ASCE 7-10.
    ''' </summary>
    Public Property Method As String    'Method of applying the seismic loads to the structure.  Options = "ASCE 7-10", "NZS 1170.5"
        Get
            Return _Method
        End Get
        Set(value As String)
            _Method = value
            Validate()
        End Set
    End Property
    Public ReadOnly Property MethodList As List(Of String)
        Get
            ' This builds a new list on each read. MethodUI binds to it by name, so these strings
            ' must match the Select Case labels exactly.
            Return {"ASCE 7-10", "NZS 1170.5"}.ToList
        End Get
    End Property
    Public Property MethodUI As UIDropDown

#End Region

    Dim TT_Text_RatioShear As String
    Dim TT_Text_RatioVer As String
    Dim TT_Method As String

    Public Sub New()
        'Defaults
        Title = "Standard: MANUAL"
        TitleUI = New UIEntry(Me, NameOf(Title), UITypes.Title, Unit.String, Title, "Manually Specify Seismic Loading", NameOf(TitleUI)) With {.Description = Title}
        SpecUI = New UIString(Me, NameOf(Spec), NameOf(Spec), "Enter the design standard that was used to calculate the loads, or the specification.  This is only a text field that is used for reference, it has no impact on the calculations.", NameOf(SpecUI)) With {.Description = "What is the basis for the loads being entered"}
        FtUI = New UIEntry(Me, NameOf(Ft), UITypes.DoubleU, Unit.Force.Lb_N, "Ft", "Some codes determine a point load to be placed at the top of the structure, please enter that force here.  Zero if there is none to be applied.", NameOf(FtUI)) With {.Description = "Load applied at the top of the stack (0 if none)"}
        TT_Text_RatioShear = "Enter total base shear as a percentage of Dead Weight.  For example, if you want to specify that the total base shear is 50% of the dead load, then enter 0.5)"
        RatioShearUI = New UIEntry(Me, NameOf(RatioShear), UITypes.DoubleU, Unit.None.Places3, NameOf(RatioShear), TT_Text_RatioShear, NameOf(RatioShearUI)) With {.Description = "Ratio of Base Shear to Dead Weight (g-force)"}
        TT_Text_RatioVer = "Enter 0 for no seismic loads in vertical direction, 0.5 would represent 50% of weight of stack being applied in the vertical direction) "
        RatioVerUI = New UIEntry(Me, NameOf(RatioVer), UITypes.DoubleU, Unit.None.Places3, NameOf(RatioVer), TT_Text_RatioVer, NameOf(RatioVerUI)) With {.Description = "Ratio of Base Vertical Load to Dead Weight (g-force)"}
        TT_Method = MultiLine({"Apply loads per the following:",
                       "  ASCE 7-10:  Fx = Cvx * V          {12.8-11}",
                       "              Cvx = Wx*hx^k  / (Summation (wi*hi^k))   {12.8-12}",
                       "              k = 1 for period <= 0.5s or k=2 for preiods between 0.5 and 2.5 sec.",
                       "                  interpolate between these two extremes.",
                       "",
                       "  NZS 1170.5:  Fi = Ft + 0.92*V * wi*hi / (Summation(wi*hi))   {Eqn 6.2(2)}",
                       "               Ft = 0.08*V   (If user enters a value for Ft then it overrides this calculated value)",
                       ""})
        MethodUI = New UIDropDown(Me, NameOf(Method), "Method", TT_Method, NameOf(MethodUI)) With {.Description = "Method used to apply the loads to the structure", .BindItemSource = NameOf(MethodList)}
        'Defaults
        Ft = 0
        ' These defaults are not the FileIO fallbacks (0.2 and 1.0), so a file without these keys
        ' loads different values than a new object has.
        RatioShear = 1
        RatioVer = 1.5
        Spec = ""
        Method = "ASCE 7-10"
        'Upgradable Properties
        Code_Seismic = "Code_Seismic_Manual"
        Header = "Seismic Manual"
    End Sub

    Public Function Clone() As ClsEQ_Manual
        Dim ans As New ClsEQ_Manual
        ans.Title = Title : ans.Spec = Spec
        ans.Ft = Ft : ans.RatioShear = RatioShear : ans.RatioVer = RatioVer : ans.Method = Method
        ' The ?. operator keeps a Nothing load set as Nothing in the copy. Otherwise the copy gets
        ' its own load collection.
        ans.SeismicLoads = SeismicLoads?.Clone
        ans.SeismicLoadsVertical = SeismicLoadsVertical?.Clone
        ans.Fac_Live.Value = Fac_Live.Value
        ans.Fac_Oper.Value = Fac_Oper.Value
        CloneBase(ans)
        Return ans
    End Function

    Public Overrides Sub FileIO(prefix As String) Implements ISeismicStandard.FileIO
        ' Keys take the form prefix & "MANUAL." & name. With prefix "EQ." the top force is stored
        ' under "EQ.MANUAL.FT".
        prefix &= "MANUAL."
        LineIO(prefix & "SPEC", Spec, "")
        LineIO(prefix & "FT", Ft, 0.0)
        LineIO(prefix & "RATIOSHEAR", RatioShear, 0.2)
        LineIO(prefix & "RATIOVER", RatioVer, 1.0)
        LineIO(prefix & "METHOD", Method, "ASCE 7-10")
        Fac_Live.Places3.LineIO(prefix & "FAC_LIVE", 0.6)
        Fac_Oper.Places3.LineIO(prefix & "FAC_OPER", 0.6)
    End Sub

    Public Function Calculations(FEA As ClsRisFEA) As ClsOutput_Collection Implements ISeismicStandard.Calculations
        Dim ans As New ClsOutput_Collection
        ' Both load sets are emptied first so that rerunning the calculation does not add a second
        ' set of loads.
        SeismicLoads.Clear()        'Initialize
        SeismicLoadsVertical.Clear()   'Initialize
        Dim Title As String = "Seismic Loads Manually"
        Dim Subtitle As String = If(Spec = "", "Seismic Loads Manually Specified by User", "Seismic Loads Entered by User are Based upon " & Spec)
        'Print the Title
        ans.AddHdr(0, Title, Subtitle, "", "NEUTRAL", System.Windows.HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        ans.AddBlank()
        ans.Add(InputEcho)
        'Get the period of the structure (for definition of k)
        Dim ModeT As ClsDynMode = FEA.DynModes.MinPeriodFirstMode()
        ' The period is the inverse of the first-mode frequency. For example, 2 Hz gives T = 0.5
        ' s.
        Dim T As Double = (1 / ModeT.Frequency) : ans.Add("T", "Period of Structure", T, Unit.Dynamic.Period)
        ans.AddBlank()
        'Reserve space
        Dim Wx_List As New List(Of Double)     'List of weights of each element
        Dim hx_List As New List(Of Double)     'List of heights of each element
        'Get the total weight for each member and the overall centroid.
        Dim Wt, Base_Shear, Base_Ver, k As Double
        ' Only CYLINDER and MODIFIED CYLINDER members carry weight and seismic load. Braces and
        ' other members are left out of every sum.
        For m As Integer = 0 To FEA.Members.Count - 1
            Dim Memb As ClsMemb = FEA.Members(m)
            Dim JStart As ClsJoint = FEA.Joints.FindInst(Memb.JointStart.Num)
            If Memb.MembType = "CYLINDER" Or Memb.MembType = "MODIFIED CYLINDER" Then
                Dim wx As Double = FEA.Masses.EffMembMass_lb_per_in(Memb.Num, FEA.Members, FEA.Joints, True, True) * Memb.L.Inches   'Convert UnitMass lb_sec2_per_in into Weight (in lbs)
                Wx_List.Add(wx)
            Else
                'This is not a cylinder member.  Either a brace or other that is not in the seismic calculation
            End If
        Next
        'Sum the weights
        Wt = Wx_List.Sum : ans.Add("Wt", "Weight of stack", Wt, "ENGLISH", Unit.Weight.Lb_Kg.Places0)
        If UnitsGlobal = "METRIC" Then ans.Add("Wt", "Weight of stack", Wt, "ENGLISH", Unit.Force.Lb_N)  'Show the metric version of units
        'Get the base shear 
        Base_Shear = RatioShear * Wt : ans.Add("Base_Shear", "Seismic Base Shear (RatioShear * Wt)", Base_Shear, "ENGLISH", Unit.Force.Lb_N)
        Base_Ver = RatioVer * Wt : ans.Add("Base_Ver", "Seismic Base Vertical Load (RatioVer * Wt)", Base_Ver, "ENGLISH", Unit.Force.Lb_N)
        Select Case Method
            Case "NZS 1170.5"
                ' NZS distributes the load linearly with height, so k stays 1 and the period is
                ' not used.
                k = 1   'Period is less than 1, so k = 1 per eqn 6.2(2)
            Case Else
                ' Between 0.5 s and 2.5 s, k is interpolated linearly. For example, T = 1.0 s
                ' gives k = 1.25 and T = 1.5 s gives k = 1.5.
                If T <= 0.5 Then k = 1 Else If T >= 2.5 Then k = 2 Else k = Interpolate_LinLin(0.5, T, 2.5, 1, 2, True) 'k will be a value between 1 and 2 depending on the period.
                ans.Add("Kfac", "Exponent based upon Period per ASCE 7-10 Eqn 12.8-12", k, Unit.None.Places3) : ans.AddBlank()
        End Select
        'Establish the distance to the center of mass of each cylinder member above the base (The bottom of the stack is temporarily considered the elevation 0)
        Dim wx_hx As New List(Of Double)        'List of weight times height for each element
        For m As Integer = 0 To FEA.Members.Count - 1
            Dim Memb As ClsMemb = FEA.Members(m)
            If Memb.MembType = "CYLINDER" Or Memb.MembType = "MODIFIED CYLINDER" Then
                Dim JStart As ClsJoint = FEA.Joints.FindInst(Memb.JointStart.Num)
                Dim J As ClsJoint = FEA.Joints.FindInst(Memb.JointStart.Num)
                Dim JEnd As ClsJoint = FEA.Joints.FindInst(Memb.JointEnd.Num)
                ' The height is the mean of the start and end joint Y values, which is the
                ' member's mid-height.
                Dim hx_in As Double = (J.Y.Feet + JEnd.Y.Feet) / 2 'Elevation above the bottom of the stack (tempprarily) (feet)
                Dim wx_hx_element_lb_ft As Double
                ' The metric branch multiplies every term by 4.45 * 0.3048^k. Because k is the
                ' same for all members, this factor cancels in Cvx. Only the printed wx*hx column
                ' and the Denom value change.
                If UnitsGlobal = "METRIC" Then wx_hx_element_lb_ft = Wx_List(hx_List.Count) * 4.45 * (hx_in * 0.3048) ^ k Else wx_hx_element_lb_ft = Wx_List(hx_List.Count) * (hx_in) ^ k 'Metric is in lb-m
                wx_hx.Add(wx_hx_element_lb_ft)
                hx_List.Add(hx_in)
            End If
        Next
        'Sum the elemental weight * distance from bottom (labeled as wx_hx)
        Dim Sum_wx_hx As Double = wx_hx.Sum
        'Assign the seismic forces to the model for each element relative to the percentage of "force" applied to the structure
        Dim SeismicForces As New List(Of Object)
        Dim Cvx_List As New List(Of Double)
        Dim Shear_List As New List(Of Double)
        Dim Ver_List As New List(Of Double)
        For m As Integer = 0 To FEA.Members.Count - 1
            Dim Memb As ClsMemb = FEA.Members(m)
            If Memb.MembType = "CYLINDER" Or Memb.MembType = "MODIFIED CYLINDER" Then
                Dim wx_element_lbs As Double = FEA.Masses.EffMembMass_lb_per_in(Memb.Num, FEA.Members, FEA.Joints, True, True) * Memb.L.Feet
                Dim CG As Point3D = Memb.MidPoint(FEA.Joints)
                ' Dividing by 12 converts inches to feet. The result is stored as formatted text,
                ' so the Elev column is a string column and can take the "Total" label later.
                Dim hx_in_pt_B As Double = CG.Y / 12  'Elevation above the bottom of the stack (feet)
                SeismicForces.Add(Unit.Elevation.Places3.SendStrToForm(hx_in_pt_B, False, True))
            End If
        Next
        'Add some seismic load at the Top "Ft" if specified
        Dim JNum_Top As Integer = FEA.Joints(0).Num    'FEA model is ordered such that the first joint is always the top of the stack 
        ' Define common parameters needed
        Dim Fi_lbs, Ft_lbs As Double
        ' A positive Ft entered by the user replaces the calculated top force. A zero or negative
        ' Ft means no top force under ASCE 7-10, and 0.08*V under NZS 1170.5.
        If Ft > 0 Then                                                                  'Use the Manually entered Ft Value
            Ft_lbs = Ft
            SeismicLoads.AddJointLd("Seismic Ft Jt Force", JNum_Top, Ft_lbs, "Seismic")
        Else
            Select Case Method
                Case "NZS 1170.5"
                    ' For example, V = 10,000 lb gives Ft = 800 lb, and the members share 0.92*V =
                    ' 9,200 lb.
                    Ft_lbs = 0.08 * Base_Shear   '"  Fi = Ft + 0.92*V * wi*hi / (Summation(wi*hi))   {Eqn 6.2(2)}"
                    SeismicLoads.AddJointLd("Seismic Ft Jt Force", JNum_Top, Ft_lbs, "Seismic")
                    ans.Add("Ft", "Force applied to top of structure: 0.08 * Vs", Ft_lbs, "ENGLISH", Unit.Force.Lb_N)
            End Select
        End If
        'Add the lateral force at each of the lower elements
        For m As Integer = 0 To FEA.Members.Count - 1
            Dim Memb As ClsMemb = FEA.Members(m)
            If Memb.MembType = "CYLINDER" Or Memb.MembType = "MODIFIED CYLINDER" Then
                Dim Wx_hx_element_lb_ft As Double = wx_hx(Cvx_List.Count)
                ' Over the cylinder members the Cvx values add up to 1. If every height term is
                ' zero, this becomes 0/0 and Cvx is NaN.
                Dim Cvx As Double = Wx_hx_element_lb_ft / Sum_wx_hx    'Ratio of Total Seismic Force assigned to this element
                Cvx_List.Add(Cvx)
                Dim Fi As Double
                Select Case Method
                    Case "NZS 1170.5"
                        ' A user-entered Ft does not change this factor. With a manual Ft under
                        ' NZS, the total lateral load is Ft + 0.92*V.
                        Fi = 0.92 * Cvx * Base_Shear    '"  Fi = Ft + 0.92*V * wi*hi / (Summation(wi*hi))   {Eqn 6.2(2)}"
                    Case Else
                        Fi = Cvx * Base_Shear
                End Select
                ' The member force is spread evenly along its length. For example, 1,200 lb on a
                ' 20 ft member gives 60 lb/ft.
                Fi_lbs = Fi / Memb.L.Feet               '{converted from force to uniform load}
                Shear_List.Add(Fi)
                SeismicLoads.AddMembUni_lb_per_ft("Seismic Load Memb # " & Memb.Num.ToString, Memb.Num, Fi_lbs, "Seismic")  'Save this as the seismic code forces
                ' The vertical load depends only on the member's weight, not on its height or the
                ' method. No vertical top force is applied.
                Dim F_Ver = RatioVer * Wx_List(Ver_List.Count)    'The vertical load is applied as a ratio of the weight of this member assembly
                Dim F_Ver_lb_ft = F_Ver / Memb.L.Feet               '{converted from force to uniform load}
                Ver_List.Add(F_Ver)
                SeismicLoadsVertical.AddMembUni_lb_per_ft("Seismic Vertical Load Memb # " & Memb.Num.ToString, Memb.Num, F_Ver_lb_ft, "Seismic Vertical")  'Save this as the seismic code forces
            End If
        Next
        'Add Totals to some of the lists so that the totals can be shown
        SeismicForces.Add("Total")
        ' The totals are appended after all loads have been applied, so from here on these lists
        ' are only used for display. The Cvx total should read 1.000. Under NZS the Shear total is
        ' 0.92*V, because Ft is not included in that column.
        Wx_List.Add(Wx_List.Sum)
        wx_hx.Add(Sum_wx_hx)
        Cvx_List.Add(Cvx_List.Sum)
        Shear_List.Add(Shear_List.Sum)
        Ver_List.Add(Ver_List.Sum)
        'Show the data in a table
        Dim Tbl As New ClsTableData(Me, 0, "", Nothing, "", True, False, True)
        Tbl.Cols.AddCol("Elev", Unit.Elevation.Flex3.Units(UnitsGlobal), Unit.String, SeismicForces) 'Add the list of seismic forces
        Tbl.Cols.AddDouble("hx", "", Unit.Length.Ft_m_3places, hx_List)
        Tbl.Cols.AddDouble("wx", "", Unit.Force.Lb_N, Wx_List)
        Select Case Method
            Case "NZS 1170.5"
                Tbl.Cols.AddDouble("wx*hx", "", Unit.None.Places1, wx_hx)
            Case Else
                Tbl.Cols.AddDouble("wx*hx^k", "", Unit.None.Places1, wx_hx)
        End Select
        Tbl.Cols.AddDouble("Cvx", "", Unit.None.Places3, Cvx_List)
        Tbl.Cols.AddDouble("Shear", "", Unit.Force.Lb_N, Shear_List)     'Add the Shear Load from the seismic load
        Tbl.Cols.AddDouble("Ver", "", Unit.Force.Lb_N, Ver_List)     'Add the Vertical Load from the seismic load
        Select Case Method
            Case "NZS 1170.5"
                ' Int truncates the denominator, and Str adds a leading space for positive
                ' numbers.
                Tbl.Notes.AddLine("Denom = Summation(wx*hx)  = " & Str(Int(Sum_wx_hx)))
                Tbl.Notes.AddLine("Cvx = % of Total Base Shear: wx*hx / Denom")
                Tbl.Notes.AddLine("Shear = 0.92 * Vs * Cvx   {Eqn 6.2(2)}")
                Tbl.Notes.AddLine("Ver = RatioVer * wx")
            Case Else
                Tbl.Notes.AddLine("hx    = Distance from Bottom of Stack")
                Tbl.Notes.AddLine("Elev  = Elevation above grade")
                Tbl.Notes.AddLine("Denom = Summation(wx*hx^k)  = " & Str(Int(Sum_wx_hx)))
                Tbl.Notes.AddLine("Cvx   = % of Total Base Shear: wx*hx^k / Denom")
                Tbl.Notes.AddLine("Ver   = RatioVer * wx")
        End Select
        ans.Add(Tbl.Output(Nothing, True))
        Tbl = Nothing
        Return ans
    End Function

End Class

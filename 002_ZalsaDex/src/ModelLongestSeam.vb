''' <summary>
''' One tabulated curve keyed by Category, Bs, L1h_Ratio and H; List_VpFL and List_AmpFac are read
''' as pairs by index, so both lists must have the same length and order.
''' </summary>
<Serializable()>
Public Class ClsNBR_AmpFac

    ''' <summary> Selection of response spectrum curves based on building importance </summary>
    ''' <remarks> NBR 15421 Fig 5 - Site Coefficient (Fa) S2, S3, S4, S5</remarks>
    Public Property Category() As String

    ''' <summary> BaseWidth (m) </summary>
    Public Property Bs As Double

    ''' <summary> Distance from base of structure to center of gravity divided by height of structure
    ''' Distance from base to approximate center of gravity divided by height of structure (l1/h)</summary>
    Public Property L1h_Ratio As Double

    ''' <summary>Height of tank (m)</summary>
    Public Property H As Double

    ''' <summary> List Spectral acceleration (g) </summary>
    '''<remarks>***Multiply listed values by Ss to determine response spectral acceleration for each curve (e.g., Ss for the first curve = 0.4*[0.365]=0.146)</remarks>
    Public Property List_VpFL() As List(Of Double)

    ''' <summary> List Normalized Main Anchorage Chair Lug Base Shear Force (Fi/mi)(g) </summary>
    Public Property List_AmpFac() As List(Of Double)

    Sub New(_Category As String, _Bs As Double, _l1h_Ratio As Double, _h As Double,
            _List_VpFL As List(Of Double), _List_AmpFac As List(Of Double))
        Category = _Category
        Bs = _Bs
        L1h_Ratio = _l1h_Ratio
        H = _h
        List_VpFL = _List_VpFL
        List_AmpFac = _List_AmpFac
    End Sub
End Class
''' <summary>
''' Lookups return the first entry matching all four keys, so any later entry with the same keys is
''' never reached.
''' </summary>
<Serializable()>
Public Class ClsNBR_AmpFac_Collection
    Inherits List(Of ClsNBR_AmpFac)
    Sub Add(Category As String, Bs As Double, l1h_Ratio As Double, h As Double,
            List_VpFL As List(Of Double), List_AmpFac As List(Of Double))
        MyBase.Add(New ClsNBR_AmpFac(Category, Bs, l1h_Ratio, h, List_VpFL, List_AmpFac))
    End Sub

    ''' <summary>
    ''' A d/h ratio other than 0 or 0.2 is forced to 0.2, and a height other than 25, 100 or 300 is
    ''' forced to 25; Bs is matched as given.
    ''' </summary>
    Private Function Get_List_VpFl(Category As String, dh_ratio As Double, h As Double, Bs As Double) As List(Of Double)

        'look up list of VpFL for specific curve
        If IsNotZero(dh_ratio) And Not IsMatch(dh_ratio, 0.2, 0.01) Then
            'specify 0.2 as the upper limit d/h value for L1/h
            dh_ratio = 0.2
        End If

        If Not IsMatch(h, 25, 0.01) And Not IsMatch(h, 100, 0.01) And Not IsMatch(h, 300, 0.01) Then
            'default to 25 ft height for comparison
            h = 25
        End If

        For Each item As ClsNBR_AmpFac In Me
            With item
                If .Category = Category And IsMatch(.L1h_Ratio, dh_ratio, 0.01) And IsMatch(.Bs, Bs, 0.01) And IsMatch(.H, h, 0.01) Then
                    Return item.List_VpFL
                End If
            End With
        Next

        ' Returns Nothing when no curve matches, and callers pass the result straight to
        ' List_Lookup.
        Return Nothing

    End Function

    ''' <summary>
    ''' Unlike Get_List_VpFl, the inputs are not adjusted here, so callers must pass tabulated key
    ''' values.
    ''' </summary>
    Private Function Get_List_AmpFac(Category As String, dh_ratio As Double, h As Double, Bs As Double) As List(Of Double)

        'look up list of Amplification Factors for specific curve
        Dim List_AmpFac As New List(Of Object)

        For Each item As ClsNBR_AmpFac In Me
            With item
                If .Category = Category And IsMatch(.L1h_Ratio, dh_ratio, 0.01) And IsMatch(.Bs, Bs, 0.01) And IsMatch(.H, h, 0.01) Then
                    Return item.List_AmpFac
                End If
            End With
        Next

        Return Nothing

    End Function

    ''' <summary>
    ''' Off-table Bs, d/h and height values fall back to 0.01, 0 and 25 before the lookup.
    ''' </summary>
    Private Function Get_AmpFac_OnCurve(Category As String, dh_ratio As Double, h As Double, Bs As Double, VpFL As Double) As Double

        If Not IsMatch(Bs, 0.01, 0.01) And Not IsMatch(Bs, 0.02, 0.01) Then
            Bs = 0.01
        End If

        If IsNotZero(dh_ratio) And Not IsMatch(dh_ratio, 0.2, 0.01) Then
            dh_ratio = 0
        End If

        If IsNotEqual(h, 25, 0.01) And IsNotEqual(h, 100, 0.01) And IsNotEqual(h, 300, 0.01) Then
            h = 25
        End If

        'ensure Vp/FL is less than 0.1 for anything on the curve
        If VpFL > 0.1 Then VpFL = 0.1

        'default to uppermost curve
        If Category <> "I" And Category <> "II" And Category <> "III" And Category <> "IV" And Category <> "V" Then
            Category = "I"
        End If

        'get list of VpFL for specific curve
        Dim List_VpFL As List(Of Double) = Get_List_VpFl(Category, dh_ratio, h, Bs)

        'get list of Amplification Factors for specific curve
        Dim List_AmpFac As List(Of Double) = Get_List_AmpFac(Category, dh_ratio, h, Bs)

        'lookup amp factor based on VpFL
        Dim AmpFac As Double = List_Lookup(List_VpFL, List_AmpFac, VpFL, False, True)

        Return AmpFac

    End Function

    ''' <summary>
    ''' Evaluates one chart, either d/h = 0 or d/h = 0.2, by interpolating first across height and
    ''' then across Bs. Every lookup uses the VpFL axis of the (height 25, Bs 0.01) curve, so all
    ''' curves in a chart must share that axis.
    ''' </summary>
    Private Function Get_AmpFac_dhchart(Category As String, h As Double, Bs As Double, use_dh_upper As Boolean, VpFL As Double) As Double

        'get list for dh = 0.2 chart
        Dim dh_coeff As Double = 0.0
        If use_dh_upper Then
            dh_coeff = 0.2
        End If

        Dim L1_025_list_VpFL As List(Of Double) = Get_List_VpFl(Category, dh_coeff, 25, 0.01)
        Dim L1_025_list_AmpFac As List(Of Double) = Get_List_AmpFac(Category, dh_coeff, 25, 0.01)


        Dim L1_2_list_AmpFac As List(Of Double) = Get_List_AmpFac(Category, dh_coeff, 25, 0.02)
        Dim L1_1_list_AmpFac As List(Of Double) = Get_List_AmpFac(Category, dh_coeff, 100, 0.01)
        Dim L1_2_1_list_AmpFac As List(Of Double) = Get_List_AmpFac(Category, dh_coeff, 100, 0.02)
        Dim L1_3_list_Fm As List(Of Double) = Get_List_AmpFac(Category, dh_coeff, 300, 0.01)
        Dim L1_3_2_list_Fm As List(Of Double) = Get_List_AmpFac(Category, dh_coeff, 300, 0.02)


        'Get Fm for height
        Dim Fm_L1_05 As Double, Fm_L1_2 As Double 'L1/h = 0.025
        Dim Fm_L1_1 As Double, Fm_L1_2_1 As Double 'L1/h = 0.10
        Dim Fm_L1_3 As Double 'L1/h = 0.30

        ' Heights of 25 or less, and of 300 or more, use the edge curves without extrapolation.
        If h <= 25 Then
            Fm_L1_05 = List_Lookup(L1_025_list_VpFL, L1_025_list_AmpFac, VpFL, False, True)
            Fm_L1_2 = List_Lookup(L1_025_list_VpFL, L1_2_list_AmpFac, VpFL, False, True)

        ElseIf h >= 300 Then
            Fm_L1_05 = List_Lookup(L1_025_list_VpFL, L1_3_list_Fm, VpFL, False, True)
            Fm_L1_2 = List_Lookup(L1_025_list_VpFL, L1_3_2_list_Fm, VpFL, False, True)

        ElseIf h > 25 And h <= 100 Then
            ' For example, h = 60 gives a + (b - a) * (60 - 25) / (100 - 25), which is about 47%
            ' of the way toward the 100 curve.
            Dim Fm_L1_05_a As Double = List_Lookup(L1_025_list_VpFL, L1_025_list_AmpFac, VpFL, False, True)
            Dim Fm_L1_05_b As Double = List_Lookup(L1_025_list_VpFL, L1_1_list_AmpFac, VpFL, False, True)
            Fm_L1_05 = Interpolate_LinLin(25, h, 100, Fm_L1_05_a, Fm_L1_05_b, True)

            Dim Fm_L1_2_a As Double = List_Lookup(L1_025_list_VpFL, L1_2_list_AmpFac, VpFL, False, True)
            Dim Fm_L1_2_b As Double = List_Lookup(L1_025_list_VpFL, L1_2_1_list_AmpFac, VpFL, False, True)
            Fm_L1_2 = Interpolate_LinLin(25, h, 100, Fm_L1_2_a, Fm_L1_2_b, True)

        ElseIf h > 100 And h <= 300 Then
            Dim Fm_L1_05_a As Double = List_Lookup(L1_025_list_VpFL, L1_1_list_AmpFac, VpFL, False, True)
            Dim Fm_L1_05_b As Double = List_Lookup(L1_025_list_VpFL, L1_3_list_Fm, VpFL, False, True)
            Fm_L1_05 = Interpolate_LinLin(100, h, 300, Fm_L1_05_a, Fm_L1_05_b, True)

            Dim Fm_L1_2_a As Double = List_Lookup(L1_025_list_VpFL, L1_2_1_list_AmpFac, VpFL, False, True)
            Dim Fm_L1_2_b As Double = List_Lookup(L1_025_list_VpFL, L1_3_2_list_Fm, VpFL, False, True)
            Fm_L1_2 = Interpolate_LinLin(100, h, 300, Fm_L1_2_a, Fm_L1_2_b, True)
        End If

        Dim Fm As Double
        ' Bs is held to the range 0.01 to 0.02; Bs = 0.015 gives the midpoint of the two
        ' height-interpolated values.
        If Bs <= 0.01 Then
            'use Fm for l1/h = 0.025 (0.01/0.4)
            Fm = Fm_L1_05
        ElseIf Bs >= 0.02 Then
            'use Fm for l1/h = 0.05 (0.02/0.4)
            Fm = Fm_L1_2
        Else
            'interpolate
            Fm = Interpolate_LinLin(0.01, Bs, 0.02, Fm_L1_05, Fm_L1_2, True)
        End If

        Return Fm

    End Function
    ''' <summary>
    ''' Both charts are always evaluated. A d/h ratio of 0.2 or more uses the upper chart; for
    ''' example, d/h = 0.05 gives Lo + 0.25 * (Hi - Lo).
    ''' </summary>
    Public Function Calc_AmpFac(Category As String, dh_ratio As Double,
                                Bs As Double,
                                h As Double, VpFL As Double) As Double


        'get amp factor for lower chart (dh = 0)
        Dim list_VpFL As List(Of Double) = Get_List_VpFl(Category, 0.2, 25, 0.01)
        Dim Amp_Lo As Double = Get_AmpFac_dhchart(Category, h, Bs, False, VpFL)


        'get amp factor for upper chart (dh = 0.2)
        Dim Amp_Hi As Double = Get_AmpFac_dhchart(Category, h, Bs, True, VpFL)

        'Get amp factor per Eq 5.3
        Dim AmpFac As Double
        If dh_ratio >= 0.2 Then
            'use upper chart
            AmpFac = Amp_Hi
        Else
            AmpFac = Interpolate_LinLin(0, dh_ratio, 0.2, Amp_Lo, Amp_Hi, True)
        End If

        Return AmpFac

    End Function

End Class

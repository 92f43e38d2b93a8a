' Models an optional building parapet for wind calculations: a flag switches it on, and its height
' and porosity feed pressure coefficients and 3D wall panels. With the flag off, the height and
' porosity getters mask the stored values, GCpip and the net coefficient functions yield zero, and
' Generate_Panels returns an empty collection. Generate_Panels chooses panel shapes by comparing
' the roof's highest point with the parapet top, and it records that comparison in App-wide flags.
' The InParapetRegion functions test a height z against the same building heights, and FileIO
' passes the four settings to LineIO under keys prefixed "Parapet.".
Imports ZalsaDex
Imports ZalsaDex.Ref.Ch26
Imports devDept.Geometry

''' <summary>
''' Holds the parapet settings, which the rest of the class reads through the masking getters or, in
''' FileIO, through the backing fields.
''' </summary>
<Serializable()> Public Class ClsParapet

    Public Property IsParapet As Boolean

    Private _Parapet_Ht As Double
    Public Property Parapet_Ht As Double
        Get
            ' Nothing on a Double is 0, so callers see a zero height rather than the stored one
            ' while there is no parapet.
            If Not IsParapet Then Return Nothing
            Return _Parapet_Ht
        End Get
        Set(value As Double)
            _Parapet_Ht = value
        End Set
    End Property

    Private _Porosity As String
    Public Property Porosity As String
        Get
            ' Reports "None" while the parapet is off, so any Select on Porosity falls to its Else
            ' branch in that state.
            If Not IsParapet Then Return "None"
            Return _Porosity
        End Get
        Set(value As String)
            _Porosity = value
        End Set
    End Property

    Public Property Manual_GCPi As Double

    ''' <summary>
    ''' New instances start with no parapet, a height of 3 and a solid porosity, and the manual
    ''' coefficient is preset to 0.55.
    ''' </summary>
    Sub New()
        IsParapet = False
        _Parapet_Ht = 3
        _Porosity = "Solid"
        Manual_GCPi = 0.55
    End Sub

    ''' <summary>
    ''' Picks the internal pressure coefficient from the porosity and returns it as a dimensionless
    ''' value whose base is overridden by the chosen number. For example, porosity "Low" with
    ''' UsePositive False gives -0.18.
    ''' </summary>
    Function GCpip(UsePositive As Boolean) As Units.Dimensionless
        Dim Coeff As Double
        If not IsParapet then
            ' Without a parapet Coeff becomes 0, so negating it below still gives 0.
            Coeff= Nothing
        Else
        Select case Porosity
            Case "Manual"
                Coeff =Manual_GCPi
            Case "Solid"
                Coeff =0
            Case "Low"
                Coeff =0.18
            ' Any porosity other than the three named ones gives 0.55.
            Case else
                Coeff =0.55
        End Select
        End If
        if UsePositive=false Then Coeff=-Coeff

        ' The lambda captures the local Coeff, so the returned value keeps the sign and size
        ' chosen here.
        Return New Units.Dimensionless(Me, Html.Subscript("GC","pip"), $"Parapet Internal Press Coeff {GCPi.Subscript}", nothing, Nothing,"GCpip") with {
            .BaseOverrideGet=function(x) Coeff,
            .SetDefaultPlusOrMinus=False
        }
    End Function

    Sub FileIO(prefix As String)
        ' Each key is built as prefix & "Parapet." & name, for example "Parapet.PARAPET_HT" when
        ' the incoming prefix is empty.
        Prefix &= "Parapet."
        ' Parapet height and porosity are passed through their backing fields, so the stored values
        ' are kept while IsParapet is False.
        LineIO(prefix & "IsParapet", IsParapet, false)
        LineIO(prefix & "PARAPET_HT", _Parapet_Ht, 3)
        LineIO(prefix & "POROSITY", _Porosity, "None")
        LineIO(prefix & "MANUAL_GCPI", Manual_GCPi, 0)
    End Sub

    ''' <summary>
    ''' Gives a short label for display: "None" without a parapet, "GCPi= ±0.55" for a manual value
    ''' of 0.55, and otherwise the porosity name.
    ''' </summary>
    ReadOnly Property Desc As String
        Get
            if not IsParapet Then Return "None"

            If Porosity="Manual" Then
                Return $"GCPi= ±{Manual_GCPi}"
            else
                Return $"{Porosity}"
            End If
        End Get
    End Property

    ''' <summary>
    ''' Builds the parapet panels for a building centred on the origin, with X spanning ±L/2 and Y
    ''' spanning ±W/2, starting at eave height Eht and rising to Top. RHt is the roof's highest
    ''' point. Any RoofType other than Gabled, Flat or Monoslope returns an empty collection,
    ''' although the App flags below are still set.
    ''' </summary>
    Function Generate_Panels(RoofType As String, Eht As Double, RHt As Double, W As Double, L As Double) As ClsPanel_Collection
        Dim Panels As New ClsPanel_Collection
        If Not IsParapet Then Return Panels 'return empty collection

        ' P is reused as a template: its points, shape and location are reassigned before each
        ' clone is added.
        Dim P As New ClsPanel
        ' For example, Eht 10 and Parapet_Ht 3 give Top 13.
        Dim Top As Double = Eht + Parapet_Ht

        ' These App-wide flags are written on every call that has a parapet, so the last call
        ' decides IsParapetValidation. ParapetCount is only raised to 1, never past it.
        If RHt > Top Then 'if the roof is too high then the parapet will not be used to create walls because it covers the roof
            If App.ParapetCount < 1 Then App.ParapetCount += 1
            App.IsParapetValidation = True
        Else
            App.IsParapetValidation = False
        End If

        Select Case RoofType
            Case "Gabled"
                Panels.Add_Wall_Rect("Parapet_-Y", W / 2, L / 2, L / 2, Parapet_Ht, 0)
                Panels.Add_Wall_Rect("Parapet_+Y", W / 2, L / 2, L / 2, Parapet_Ht, 0)
                ' The walls are created starting at Z = 0 and then lifted together, so they span
                ' Eht to Eht + Parapet_Ht.
                Panels.Move(0, 0, Eht)

                ' The ridge sits at the parapet top within 0.01, so each end wall is two triangles
                ' between the roof slope and the parapet top, meeting at the ridge point at Y = 0,
                ' with no strip above.
                If (RHt - Eht).IsEqual(Parapet_Ht, 0.01) Then
                    ' The end walls are at X = -L/2 and X = +L/2, and the ridge runs along Y = 0.
                    ' Each triangle runs from an eave corner at Eht up to the ridge point, with
                    ' its apex at the eave edge at ridge height.
                    P.PtLwrLeft = New Point3D(-L / 2, W / 2, Eht)
                    P.PtLwrRight = New Point3D(-L / 2, 0, RHt)
                    P.PtUpr = New Point3D(-L / 2, W / 2, RHt)
                    P.Shape = "Triangle"
                    P.Location = "Parapet_-X"
                    P.Desc = "Parapet"
                    Panels.Add(P.Clone)

                    P.PtLwrLeft = New Point3D(-L / 2, 0, RHt)
                    P.PtLwrRight = New Point3D(-L / 2, -W / 2, Eht)
                    P.PtUpr = New Point3D(-L / 2, -W / 2, RHt)
                    P.Shape = "Triangle"
                    P.Location = "Parapet_-X"
                    P.Desc = "Parapet"
                    Panels.Add(P.Clone)

                    P.PtLwrLeft = New Point3D(L / 2, 0, RHt)
                    P.PtLwrRight = New Point3D(L / 2, W / 2, Eht)
                    P.PtUpr = New Point3D(L / 2, W / 2, RHt)
                    P.Shape = "Triangle"
                    P.Location = "Parapet_+X"
                    P.Desc = "Parapet"
                    Panels.Add(P.Clone)

                    P.PtLwrLeft = New Point3D(L / 2, -W / 2, Eht)
                    P.PtLwrRight = New Point3D(L / 2, 0, RHt)
                    P.PtUpr = New Point3D(L / 2, -W / 2, RHt)
                    P.Shape = "Triangle"
                    P.Location = "Parapet_+X"
                    P.Desc = "Parapet"
                    Panels.Add(P.Clone)

                ElseIf (RHt - Eht) < Parapet_Ht 'parapet is partial covered by roof... divides panel at RHt
                    ' The long walls are split at the ridge height, so the strips above RHt can be
                    ' kept apart from the parts below it.
                    Panels.InsertPanel("Parapet_+Y", "Z", RHt)
                    Panels.InsertPanel("Parapet_-Y", "Z", RHt)

                    ' For example, with Eht 10, RHt 12 and Top 13, each half of an end wall
                    ' becomes a trapezoid from Z 12 to 13 over a triangle from the eave at 10 up
                    ' to the ridge at 12.
                    P.PtLwrLeft = New Point3D(-L / 2, W / 2, RHt)
                    P.PtLwrRight = New Point3D(-L / 2, 0, RHt)
                    P.PtUprLeft = New Point3D(-L / 2, W / 2, Top)
                    P.PtUprRight = New Point3D(-L / 2, 0, Top)
                    P.Shape = "Trapezoid"
                    P.Location = "Parapet_-X"
                    P.Desc = "Parapet"
                    Panels.Add(P.Clone)

                    P.PtLwrLeft = New Point3D(-L / 2, W / 2, Eht)
                    P.PtLwrRight = New Point3D(-L / 2, 0, RHt)
                    P.PtUpr = New Point3D(-L / 2, W / 2, RHt)
                    P.Shape = "Triangle"
                    P.Location = "Parapet_-X"
                    P.Desc = "Parapet"
                    Panels.Add(P.Clone)

                    P.PtLwrLeft = New Point3D(-L / 2, 0, RHt)
                    P.PtLwrRight = New Point3D(-L / 2, -W / 2, RHt)
                    P.PtUprLeft = New Point3D(-L / 2, 0, Top)
                    P.PtUprRight = New Point3D(-L / 2, -W / 2, Top)
                    P.Shape = "Trapezoid"
                    P.Location = "Parapet_-X"
                    P.Desc = "Parapet"
                    Panels.Add(P.Clone)

                    P.PtLwrLeft = New Point3D(-L / 2, 0, RHt)
                    P.PtLwrRight = New Point3D(-L / 2, -W / 2, Eht)
                    P.PtUpr = New Point3D(-L / 2, -W / 2, RHt)
                    P.Shape = "Triangle"
                    P.Location = "Parapet_-X"
                    P.Desc = "Parapet"
                    Panels.Add(P.Clone)

                    'right side
                    P.PtLwrLeft = New Point3D(L / 2, -W / 2, RHt)
                    P.PtLwrRight = New Point3D(L / 2, 0, RHt)
                    P.PtUprLeft = New Point3D(L / 2, -W / 2, Top)
                    P.PtUprRight = New Point3D(L / 2, 0, Top)
                    P.Shape = "Trapezoid"
                    P.Location = "Parapet_+X"
                    P.Desc = "Parapet"
                    Panels.Add(P.Clone)

                    P.PtLwrLeft = New Point3D(L / 2, -W / 2, Eht)
                    P.PtLwrRight = New Point3D(L / 2, 0, RHt)
                    P.PtUpr = New Point3D(L / 2, -W / 2, RHt)
                    P.Shape = "Triangle"
                    P.Location = "Parapet_+X"
                    P.Desc = "Parapet"
                    Panels.Add(P.Clone)

                    P.PtLwrLeft = New Point3D(L / 2, 0, RHt)
                    P.PtLwrRight = New Point3D(L / 2, W / 2, RHt)
                    P.PtUprLeft = New Point3D(L / 2, 0, Top)
                    P.PtUprRight = New Point3D(L / 2, W / 2, Top)
                    P.Shape = "Trapezoid"
                    P.Location = "Parapet_+X"
                    P.Desc = "Parapet"
                    Panels.Add(P.Clone)

                    P.PtLwrLeft = New Point3D(L / 2, 0, RHt)
                    P.PtLwrRight = New Point3D(L / 2, W / 2, Eht)
                    P.PtUpr = New Point3D(L / 2, W / 2, RHt)
                    P.Shape = "Triangle"
                    P.Location = "Parapet_+X"
                    P.Desc = "Parapet"
                    Panels.Add(P.Clone)

                Else 'roof is higher than the parapet.... so there will be two triangles on each side where the roof slopes away from the top of the parapet
                    ' Y is where the roof slope, which falls from the ridge at Y = 0 to the eave
                    ' at Y = ±W/2, crosses the parapet top. For example, with Eht 10, Top 13, RHt
                    ' 16 and W 40, the slope reaches 13 at Y = 10.
                    Dim Y As Double = Interpolate_LinLin(Eht, Top, RHt, W / 2, 0, True)

                    P.PtLwrLeft = New Point3D(-L / 2, W / 2, Eht)
                    P.PtLwrRight = New Point3D(-L / 2, Y, Top)
                    P.PtUpr = New Point3D(-L / 2, W / 2, Top)
                    P.Shape = "Triangle"
                    P.Location = "Parapet_-X"
                    P.Desc = "Parapet"
                    Panels.Add(P.Clone)

                    ' The mirrored triangle uses -Y, because the gable is symmetric about the
                    ' ridge.
                    P.PtLwrLeft = New Point3D(-L / 2, -Y, Top)
                    P.PtLwrRight = New Point3D(-L / 2, -W / 2, Eht)
                    P.PtUpr = New Point3D(-L / 2, -W / 2, Top)
                    P.Shape = "Triangle"
                    P.Location = "Parapet_-X"
                    P.Desc = "Parapet"
                    Panels.Add(P.Clone)

                    'right side
                    P.PtLwrLeft = New Point3D(L / 2, W / 2, Eht)
                    P.PtLwrRight = New Point3D(L / 2, Y, Top)
                    P.PtUpr = New Point3D(L / 2, W / 2, Top)
                    P.Shape = "Triangle"
                    P.Location = "Parapet_+X"
                    P.Desc = "Parapet"
                    Panels.Add(P.Clone)

                    P.PtLwrLeft = New Point3D(L / 2, -Y, Top)
                    P.PtLwrRight = New Point3D(L / 2, -W / 2, Eht)
                    P.PtUpr = New Point3D(L / 2, -W / 2, Top)
                    P.Shape = "Triangle"
                    P.Location = "Parapet_+X"
                    P.Desc = "Parapet"
                    Panels.Add(P.Clone)
                End If

            Case "Flat"
                ' A flat roof needs only four full-height rectangles, one per side, lifted to the
                ' eave.
                Panels.Add_Wall_Rect("Parapet_-Y", W / 2, L / 2, L / 2, Parapet_Ht, 0)
                Panels.Add_Wall_Rect("Parapet_+Y", W / 2, L / 2, L / 2, Parapet_Ht, 0)
                Panels.Add_Wall_Rect("Parapet_-X", L / 2, W / 2, W / 2, Parapet_Ht, 0)
                Panels.Add_Wall_Rect("Parapet_+X", L / 2, W / 2, W / 2, Parapet_Ht, 0)
                Panels.Move(0, 0, Eht)

            Case "Monoslope"
                ' Only the +Y wall is a full rectangle here. The roof is at Eht at Y = +W/2 and at
                ' RHt at Y = -W/2, so the other three sides depend on the roof height.
                Panels.Add_Wall_Rect("Parapet_+Y", W / 2, L / 2, L / 2, Parapet_Ht, 0)
                Panels.Move(0, 0, Eht)

                If (RHt - Eht).IsEqual(Parapet_Ht, 0.01) Then
                    ' Each end wall gets one triangle between the single roof slope and the
                    ' parapet top, spanning the full width from the low edge to the high edge.
                    P.PtLwrLeft = New Point3D(-L / 2, W / 2, Eht)
                    P.PtLwrRight = New Point3D(-L / 2, -W / 2, RHt)
                    P.PtUpr = New Point3D(-L / 2, W / 2, RHt)
                    P.Shape = "Triangle"
                    P.Location = "Parapet_-X"
                    P.Desc = "Parapet"
                    Panels.Add(P.Clone)

                    P.PtLwrLeft = New Point3D(L / 2, W / 2, Eht)
                    P.PtLwrRight = New Point3D(L / 2, -W / 2, RHt)
                    P.PtUpr = New Point3D(L / 2, W / 2, RHt)
                    P.Shape = "Triangle"
                    P.Location = "Parapet_+X"
                    P.Desc = "Parapet"
                    Panels.Add(P.Clone)

                ElseIf (RHt - Eht) < Parapet_Ht 'parapet is partial covered by roof... divides panel at RHt

                    'left side
                    P.PtLwrLeft = New Point3D(-L / 2, W / 2, RHt)
                    P.PtLwrRight = New Point3D(-L / 2, -W / 2, RHt)
                    P.PtUprLeft = New Point3D(-L / 2, W / 2, Top)
                    P.PtUprRight = New Point3D(-L / 2, -W / 2, Top)
                    P.Shape = "Trapezoid"
                    P.Location = "Parapet_-X"
                    P.Desc = "Parapet"
                    Panels.Add(P.Clone)

                    P.PtLwrLeft = New Point3D(-L / 2, W / 2, Eht)
                    P.PtLwrRight = New Point3D(-L / 2, -W / 2, RHt)
                    P.PtUpr = New Point3D(-L / 2, W / 2, RHt)
                    P.Shape = "Triangle"
                    P.Location = "Parapet_-X"
                    P.Desc = "Parapet"
                    Panels.Add(P.Clone)

                    'right side
                    P.PtLwrLeft = New Point3D(L / 2, -W / 2, RHt)
                    P.PtLwrRight = New Point3D(L / 2, W / 2, RHt)
                    P.PtUprLeft = New Point3D(L / 2, -W / 2, Top)
                    P.PtUprRight = New Point3D(L / 2, W / 2, Top)
                    P.Shape = "Trapezoid"
                    P.Location = "Parapet_+X"
                    P.Desc = "Parapet"
                    Panels.Add(P.Clone)

                    P.PtLwrLeft = New Point3D(L / 2, -W / 2, RHt)
                    P.PtLwrRight = New Point3D(L / 2, W / 2, Eht)
                    P.PtUpr = New Point3D(L / 2, W / 2, RHt)
                    P.Shape = "Triangle"
                    P.Location = "Parapet_+X"
                    P.Desc = "Parapet"
                    Panels.Add(P.Clone)

                    ' Along the high side at Y = -W/2, only the strip from RHt to Top stands above
                    ' the roof, so it becomes one rectangle described as a trapezoid.
                    P.PtLwrLeft = New Point3D(-L / 2, -W / 2, RHt)
                    P.PtLwrRight = New Point3D(L / 2, -W / 2, RHt)
                    P.PtUprLeft = New Point3D(-L / 2, -W / 2, Top)
                    P.PtUprRight = New Point3D(L / 2, -W / 2, Top)
                    P.Shape = "Trapezoid"
                    P.Location = "Parapet_-Y"
                    P.Desc = "Parapet"
                    Panels.Add(P.Clone)

                Else 'roof is higher than the parapet.... so there will be one triangle on each side where the roof slopes away from the top of the parapet
                    ' Unlike the gabled case, the slope runs across the whole width, from W/2 at
                    ' Eht to -W/2 at RHt, so Y is where it crosses Top and there is a single
                    ' triangle per end wall.
                    Dim Y As Double = Interpolate_LinLin(Eht, Top, RHt, W / 2, -W / 2, True)

                    P.PtLwrLeft = New Point3D(-L / 2, W / 2, Eht)
                    P.PtLwrRight = New Point3D(-L / 2, Y, Top)
                    P.PtUpr = New Point3D(-L / 2, W / 2, Top)
                    P.Shape = "Triangle"
                    P.Location = "Parapet_-X"
                    P.Desc = "Parapet"
                    Panels.Add(P.Clone)

                    'right side
                    P.PtLwrLeft = New Point3D(L / 2, W / 2, Eht)
                    P.PtLwrRight = New Point3D(L / 2, Y, Top)
                    P.PtUpr = New Point3D(L / 2, W / 2, Top)
                    P.Shape = "Triangle"
                    P.Location = "Parapet_+X"
                    P.Desc = "Parapet"
                    Panels.Add(P.Clone)

                End If
        End Select
        Return Panels

    End Function

    ''' <summary>
    ''' Reports whether a windward wall height z lies in the parapet zone. Heights within 0.01 of
    ''' the eave or roof height are first snapped to them, so a point at the eave fails the strict
    ''' greater-than tests. Roof types not listed return False.
    ''' </summary>
    Function InParapetRegion_WW(z As Double, Building As ClsBuilding, Wind_Direction As String) As Boolean
        'z value in question
        'bldg used for EHt
        Dim inParapetRegion As Boolean

        If IsParapet = False Then Return False
        If z.IsMatch(Building.EHt(),0.01) Then z = Building.EHt()
        ' This check runs second, so when the eave and roof heights are within 0.01 of each other,
        ' z ends up at the roof height.
        If z.IsMatch(Building.RHt(),0.01) Then z = Building.RHt()

        Select Case Building.RoofType
            Case "Gabled", "Flat"
                If z > Building.EHt() Then inParapetRegion = True 'any part that extends above the eave
            Case "Monoslope"
                Select Case Wind_Direction
                    Case "Normal to Ridge"
                        ' For a monoslope with wind normal to the ridge, only heights above the
                        ' roof's high point count.
                        If z > Building.RHt() Then inParapetRegion = True 'the whole thing model case is under the roof
                    Case Else
                        If z > Building.EHt() Then inParapetRegion = True
                End Select
        End Select


        Return inParapetRegion
    End Function

    ''' <summary>
    ''' Leeward counterpart of InParapetRegion_WW, using the same snapping and the same rule for
    ''' gabled and flat roofs. For a monoslope, the rule depends on the wind direction.
    ''' </summary>
    Function InParapetRegion_LW(z As Double, Building As ClsBuilding, Wind_Direction As String) As Boolean
        'z value in question
        'bldg used for EHt
        Dim inParapetRegion As Boolean

        If IsParapet = False Then Return False
        If z.IsMatch(Building.EHt(),0.01) Then z = Building.EHt()
        If z.IsMatch(Building.RHt(),0.01) Then z = Building.RHt()

        Select Case Building.RoofType
            Case "Gabled", "Flat"
                If z > Building.EHt() Then inParapetRegion = True 'any part that extends above the eave
            Case "Monoslope"
                Select Case Wind_Direction
                    Case "Normal to Ridge"
                        If z > Building.EHt() Then inParapetRegion = True 'whole thing is above the eave because it is below the lowest point
                    Case Else
                        ' For other monoslope wind directions, only a height matching the parapet
                        ' top within 0.01 counts. For example, with eave 10 and parapet 3, z = 13
                        ' is in the zone but z = 12 is not.
                        If z.IsMatch(Building.EHt()+ parapet_Ht ,0.01) Then inParapetRegion = True 'the part at the top of the parapet which is the top of the lowest part of the monoslope roof

                End Select
        End Select


        Return inParapetRegion
    End Function

    ''' <summary>
    ''' Returns the windward net parapet coefficient as a Parameter with three decimal places: 1.5
    ''' with a parapet, otherwise 0 with a "not applicable" description.
    ''' </summary>
    Function A710_Ch27Pt1_GCpn_WW() As Parameter
        Dim P As Parameter
        Dim Lbl As String = Html.Subscript("GC", "pn_ww")
        Dim GC As Double = Nothing

        If IsParapet Then
            GC = 1.5
            P = New Parameter(GC, Lbl, "Parapet Windward Net Coeff", PublicUnits.Unit.None.Places3)
        Else
            GC = Nothing
            P = New Parameter(GC, Lbl, "There is no parapet and so this is not applicable", PublicUnits.Unit.None.Places3)
        End If
        Return P
    End Function

    ''' <summary>
    ''' Leeward counterpart returning -1 with a parapet, otherwise 0 with the same "not applicable"
    ''' description.
    ''' </summary>
    Function A710_Ch27Pt1_GCpn_LW() As Parameter
        Dim P As Parameter
        Dim Lbl As String = Html.Subscript("GC", "pn_lw")
        Dim GC As Double = Nothing

        If IsParapet Then
            GC = -1
            P = New Parameter(GC, Lbl, "Parapet Leeward Net Coeff", PublicUnits.Unit.None.Places3)
        Else
            GC = Nothing
            P = New Parameter(GC, Lbl, "There is no parapet and so this is not applicable", PublicUnits.Unit.None.Places3)
        End If
        Return P
    End Function


End Class

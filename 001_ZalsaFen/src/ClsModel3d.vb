' Builds the wind-load model one wind direction at a time. It filters the stored wind-plane
' elements to that direction, has them compute pressures, and gathers foundation reactions into
' ReacSummary. Setup_3DModel does this without drawing. MWFRS_3DModel clears the Eyeshot design,
' draws the wind arrow, the elements and their labels, then refreshes. ReacSummary is shared by
' both paths and is only appended to in this class, so it grows with every call until
' ReactionSummary turns it into report items.
Imports devDept.Eyeshot.Entities.Mesh
Imports devDept.Eyeshot.Entities
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Control
Imports devDept.Geometry
Imports ZalsaDex

''' <summary>
''' Model3D used for Elements and Forces
''' </summary>
''' <remarks></remarks>
<Serializable()>
Public Class ClsModel3D

#Region "Properties"

    'A collection of the 3D wind plane elements
    Property WindElems As New ClsWindElementCollection
    ''' <summary>
    ''' Has no backing field. Each read goes to ASCE.Standard, so the arrow geometry follows
    ''' whichever building that object holds at the time.
    ''' </summary>
    ReadOnly Property Building As ClsBuilding
        Get
            Return ASCE.Standard.Building
        End Get
    End Property

    'Collection of Reactions Summary
    Property ReacSummary As New ClsReactions_Collection

#End Region

#Region "Calculations"

    ''' <summary>
    ''' Places the reactions at the foundation level
    ''' </summary>
    ''' <param name="TOClevel"></param>
    ''' <remarks></remarks>
    Sub Setup_3DModel(TOClevel As Integer, WindDirection As String, Output As ClsOutput_Collection, MWFRSType As String)

        'Get Wind Direction Elements
        Dim WindElems_WindDir As ClsWindElementCollection = _WindElems.WindElementsForDirection(WindDirection)

        'Calculate Wind Pressures - DO NOT Create Eyeshot elements
        WindElems_WindDir.SetupElements(False, False, "+GCPi", WindDirection, Nothing)

        'Calculate Reactions at Grade and Foundation
        If ASCE.Settings.ShowReacs.In({"Detailed", "Summary"}) Then

            ' This direction's reactions go into a fresh collection first and are appended
            ' afterwards, so entries from earlier directions in ReacSummary are kept.
            Dim ReacsAdd As New ClsReactions_Collection
            ' TOClevel and the caller's Output are passed straight through, and ReacsAdd is given
            ' as the target collection.
            WindElems_WindDir.ReactionsCalc(TOClevel, WindDirection, True, Output, MWFRSType, ReacsAdd)

            ReacSummary.AddRange(ReacsAdd)

        End If

    End Sub

    ''' <summary>
    ''' Setups the 3D Model for eyeshot
    ''' </summary>
    ''' <remarks></remarks>
    Sub MWFRS_3DModel(Wind_Direction As String, Press_Type As String, MWFRSType As String, Eyeshot3d As UCEyeshot3D)

        'Eyeshot Design
        Dim VPD As Design = Eyeshot3d.VPDesign

        'Clear the Eyeshot Panel
        VPD.Clear()

        'First Layer is the labels
        VPD.Layers(0).Color = WPFEyeShot.ToDrawingColor(ZalsaDex.Eyeshot3D.MWFRSLayerColors("Layer0"))
        ' Unlike Setup_3DModel, the reaction call further down uses a fixed level of 2. It passes
        ' a new, discarded output collection, writes straight into ReacSummary, and does not check
        ' ShowReacs.
        VPD.Layers(0).Name = "Labels & Dimensions"

        'Setup a Wind Arrow
        '------------------------------------------------------------------------------------------------
        '------------------------------------------------------------------------------------------------
        'Begin with creating the wind arrow
        'Wind Arrows for Eave and Ridge
        '------------------------------------------------------------------------------------------------
        WindArrow(VPD, Wind_Direction)

        'Get Wind Direction Elements
        Dim WindElems_WindDir As ClsWindElementCollection = _WindElems.WindElementsForDirection(Wind_Direction)

        '----------------------------------------------------------------------------------
        'Display Pressures in 3D model
        '----------------------------------------------------------------------------------
        '----------------------------------------------------------------------------------
        WindElems_WindDir.SetupElements(True, True, Press_Type, Wind_Direction, Eyeshot3d)

        'Calculate Reactions at Grade and Foundation
        WindElems_WindDir.ReactionsCalc(2, Wind_Direction, True, New ClsOutput_Collection, MWFRSType, ReacSummary)

        'Print the labels
        WindElems_WindDir.LabelsPrint(Eyeshot3d, Press_Type)

        'Refresh Eyeshot
        VPD.Refresh()

    End Sub

    ''' <summary>
    ''' Wind Arrow for Eye
    ''' </summary>
    ''' <param name="vpd"></param>
    ''' <param name="Wind_Direction"></param>
    ''' <remarks></remarks>
    Sub WindArrow(vpd As Design, Wind_Direction As String)

        ' Every arrow size below scales with W, the building's least horizontal dimension.
        Dim Arr_Origin As Point3D
        Dim Arr_Direction As Vector3D
        Dim W As Double = Building.Least_Hor_Dim()

        ' A zero least dimension would give a zero-size arrow, so 20 is used instead.
        If W.IsZero = True Then
            W = 20
        End If

        'Utility Vars for Arrows
        Dim Diameter As Double = W * 0.03    '<- Direction vector length ~ Actual Size
        Dim Arr_Len As Double = W / 50 * 8   '<-- 1 cm = 8 M
        Dim Cone_Len As Double = Diameter * 2
        Dim Enclos_Len As Double = Cone_Len * 3
        ' Arr_Dist is the full arrow length and keeps the arrow clear of the building. For
        ' example, W = 50 gives Diameter 1.5, Arr_Len 8, Cone_Len 3, Enclos_Len 9 and Arr_Dist 17.
        Dim Arr_Dist As Double = Arr_Len + Enclos_Len

        ' The placements below treat the footprint as centred on the origin with the ridge along
        ' X, so ±Ridge_L/2 and ±B_L/2 are its edges.
        Dim B_L As Double = Building.WidthNorm_To_Ridge()
        Dim Ridge_L As Double = Building.Length_Of_Ridge()
        Dim Arr_1 As Mesh

        ' L-shaped buildings place the arrow from the wing dimensions L1 to L4 in feet, 30 beyond
        ' the outline. The height is half the eave height plus 1.5 diameters.
        If Building.BuildingType = "L Shaped" Then

            Dim LS As ClsLShaped = Building.LShaped
            Dim Z_Plus As Double = LS.Eht / 2 + Diameter * 1.5

            Select Case Wind_Direction

                Case "Wind Dir +X"
                    Arr_Origin = New Point3D(-(LS.L2.Feet - LS.L4.Feet / 2) - 30, 0, Z_Plus)
                    Arr_Direction = New Vector3D(1, 0, 0)

                Case "Wind Dir -Y" '<-- Seems reverse but not!
                    Arr_Origin = New Point3D(-LS.L2.Feet / 2 + LS.L4.Feet / 2, LS.L1.Feet / 2 + 30, Z_Plus)
                    Arr_Direction = New Vector3D(0, -1, 0)

                Case "Wind Dir -X"
                    Arr_Origin = New Point3D(LS.L4.Feet / 2 + 30, -LS.L3.Feet / 2 + LS.L1.Feet / 2, Z_Plus)
                    Arr_Direction = New Vector3D(-1, 0, 0)

                ' Every other description, including "Wind Dir +Y" and unknown strings, starts
                ' below the shape and points +Y.
                Case Else
                    Arr_Origin = New Point3D(-LS.L2.Feet / 2 + LS.L4.Feet / 2, -LS.L3.Feet + LS.L1.Feet / 2 - 30, Z_Plus)
                    Arr_Direction = New Vector3D(0, 1, 0)

            End Select

        Else

            Select Case Wind_Direction

                ' All these names blow along +X. The exception is domed roofs, where the arrow
                ' sits on the -Y side and points +Y.
                Case "Parallel to Ridge", "Longitudinal", "Longitudinal Torsional", "Wind Dir 90 Deg", "Wind Dir +X"
                    Select Case Building.RoofType
                        Case "Domed"
                            Arr_Origin = New Point3D(0, -B_L / 2 - Arr_Dist - 20, Building.EHt() / 2 + Diameter * 1.5)
                        ' Multi-gabled and sawtooth roofs shift the arrow to y = B_L/2 instead of
                        ' the centreline.
                        Case "MultiGabled", "Sawtooth"
                            Arr_Origin = New Point3D(-Ridge_L / 2 - Arr_Dist - 20, B_L / 2, Building.EHt() / 2 + Diameter * 1.5)
                        Case Else
                            Arr_Origin = New Point3D(-Ridge_L / 2 - Arr_Dist - 20, 0, Building.EHt() / 2 + Diameter * 1.5)
                    End Select
                    If Building.RoofType = "Domed" Then
                        Arr_Direction = New Vector3D(0, 1, 0)
                    Else
                        Arr_Direction = New Vector3D(1, 0, 0)
                    End If

                ' Mirrors the +X placement at the far end of the ridge, pointing back along -X.
                Case "Wind Dir -X"
                    Arr_Origin = New Point3D(Ridge_L / 2 + Arr_Dist + 20, 0, Building.EHt() / 2 + Diameter * 1.5)
                    Arr_Direction = New Vector3D(-1, 0, 0)

                ' For multi-gabled and sawtooth roofs, Ridge_L is used as the Y offset instead of
                ' B_L.
                Case "Normal to Ridge", "Transverse", "Transverse Torsional", "Wind Dir 0 Deg", "Wind Dir +Y"
                    If Building.RoofType = "MultiGabled" OrElse Building.RoofType = "Sawtooth" Then
                        Arr_Origin = New Point3D(0, -Ridge_L / 2 - Arr_Dist - 20, Building.EHt() / 2 + Diameter * 1.5)
                    Else
                        Arr_Origin = New Point3D(0, -B_L / 2 - Arr_Dist - 20, Building.EHt() / 2 + Diameter * 1.5)
                    End If
                    Arr_Direction = New Vector3D(0, 1, 0)

                ' Any description not matched above, including unknown strings, puts the arrow on
                ' the +Y side pointing -Y. Multi-gabled and sawtooth roofs use the full B_L as the
                ' offset rather than half.
                Case Else
                    If Building.RoofType = "MultiGabled" OrElse Building.RoofType = "Sawtooth" Then
                        Arr_Origin = New Point3D(0, B_L + Arr_Dist + 20, Building.EHt() / 2 + Diameter * 1.5)
                    Else
                        Arr_Origin = New Point3D(0, B_L / 2 + Arr_Dist + 20, Building.EHt() / 2 + Diameter * 1.5)
                    End If
                    Arr_Direction = New Vector3D(0, -1, 0)

            End Select

        End If

        ' The start is moved back by the full arrow length so that the tip lands on Arr_Origin.
        ' With the W = 50 sizes, a +X arrow runs from 17 units before the origin up to it.
        Arr_1 = CreateArrow(Arr_Origin + -1 * Arr_Direction * (Arr_Len + Enclos_Len), Arr_Direction, Diameter, Arr_Len, Cone_Len, Enclos_Len)
        ' The layer is added before the entity because Entities.Add places the entity by layer
        ' name.
        vpd.Layers.Add("Wind Arrow", WPFEyeShot.ToDrawingColor(Eyeshot3D.MWFRSLayerColors("Wind Arrow")))
        vpd.Entities.Add(Arr_1, "Wind Arrow")

        '----------------------------------------------------------------------------------------------------
        'Additional Transverse and Longitudinal Arrows
        If Wind_Direction = "Transverse" OrElse
           Wind_Direction = "Transverse Torsional" OrElse
           Wind_Direction = "Longitudinal" OrElse
           Wind_Direction = "Longitudinal Torsional" Then

            ' The extra diagonal arrow for the transverse and longitudinal cases starts off the
            ' building's -X, -Y corner, 10 beyond Arr_Dist. It is not shifted back, so it begins
            ' at this point rather than ending there.
            Arr_Origin = New Point3D(-Ridge_L / 2 - Arr_Dist - 10,
                                     -B_L / 2 - Arr_Dist - 10,
                                     Building.EHt() / 2 + Diameter * 1.5)

            ' 0.707 approximates 1/√2, giving a near-unit vector at 45° between +X and +Y.
            Arr_Direction = New Vector3D(0.707, 0.707, 0)

            Dim Arr_2 As Mesh = CreateArrow(Arr_Origin, Arr_Direction, Diameter, Arr_Len, Cone_Len, Enclos_Len)

            vpd.Entities.Add(Arr_2, "Wind Arrow")

        End If

        '------------------------------------------------------------------------------------------------
        '------------------------------------------------------------------------------------------------

    End Sub

    ''' <summary>
    ''' The wind arrow: a shaft of diameter Dia and a cone of length ConeLen, ArrLen + EnclosLen long in all.
    ''' </summary>
    Private Function CreateArrow(Origin As Point3D, Direction As Vector3D, Dia As Double, ArrLen As Double, ConeLen As Double, EnclosLen As Double) As Mesh
        ' Shaft radius is Dia/2 and cone radius is Dia. The shaft is shortened by ConeLen so that
        ' shaft plus cone equals ArrLen + EnclosLen, e.g. 14 + 3 = 17 for the W = 50 sizes. 16 is
        ' the number of slices around the axis.
        Return Mesh.CreateArrow(Origin, Direction, Dia / 2, ArrLen + EnclosLen - ConeLen, Dia, ConeLen, 16, natureType.ColorSmooth, edgeStyleType.Sharp)
    End Function

    ''' <summary>
    ''' Adds an item to the Output Reports
    ''' </summary>
    ''' <param name="Output"></param>
    ''' <remarks></remarks>
    Public Sub ReactionSummary(Output As ClsOutput_Collection)
        ' Passes ReacSummary, with everything accumulated from earlier calls, to the element
        ' collection, which produces the report entries appended to Output. ReacSummary is not
        ' cleared afterwards.
        Output.AddRange(WindElems.ReactionSummary(ReacSummary))
    End Sub

#End Region

End Class

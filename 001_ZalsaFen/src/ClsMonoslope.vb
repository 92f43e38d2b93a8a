' Models an enclosed building with a single-slope roof, high (ridge) side at -Y and eave side at
' +Y, centred on the origin with length L along X and width W along Y. The Eht and Pitch setters
' keep pitch, slope angle and ridge height consistent, then re-validate through Validate, which
' uses DisableValidation as a re-entrancy guard. Panels turns these dimensions, plus the overhang
' heights and widths, into overhang, wall, roof, parapet and elevated panels.
' CreateMWFRSCh27Pt1Col registers the wind load cases, picking the wall elevation for each wind
' direction.
Imports ZalsaDex

<Serializable> Public Class ClsMonoslope : Inherits EnclosedRoofTypeBase
    Implements ZalsaDex.IUserInput

    Protected Overrides ReadOnly Property IsCustomRoofToolTip() As String
        Get
            Return "Checking this box will allow you to specify different overhangs on " &
                "each of the four sides of the building." +
                vbCrLf + vbCrLf +
                $"This Feature only available in the ZalsaFen Ultimate Version and only applicable to Gabled, Monoslope and Flat roofs."
        End Get
    End Property

    ''' <summary>
    ''' Defaults give a 50 by 100 building with a 20 eave and 25 ridge. DisableValidation is cleared
    ''' last, so the assignments above it are written to backing fields and setters used afterwards
    ''' do validate.
    ''' </summary>
    Public Sub New()
        Header = "Monoslope Roof"
        RoofTypeName = "Monoslope"
        Overhangs = New ClsOverhang_Collection("Monoslope")
        WidthSlopeTypeSelected = 2
        W.Feet.Value = 50
        L.Feet.Value = 100
        _Eht = 20 : _RHt = 25 : _Pitch = 1 : _Htman = 0 : _RAman = 0
        DisableValidation = False
    End Sub


#Region "RHt"

    Public Overrides Property Eht() As Double
        Get
            Return _Eht
        End Get
        Set(ByVal Value As Double)
            ' Only the backing field changes here; the ridge height is not recomputed from the new
            ' eave height until validation or a later Pitch set runs.
            _Eht = Value
            Validate()
        End Set
    End Property

    Public Overrides Property Pitch() As Double
        Get
            Return _Pitch
        End Get
        Set(ByVal Value As Double)
            RE = "Pitch"
            _Pitch = Value
            ' Pitch is converted to degrees and the ridge height is recomputed from eave height
            ' and that angle over WNegY. Pitch is then rebuilt from the degrees, so stored pitch
            ' and slope always come from the same value.
            _SlopeValue = PitchToDeg(Value)
            _RHt = RHtCalc(_Eht, _SlopeValue, WNegY)
            _Pitch = DegToPitch(_SlopeValue)
            ' The refresh is skipped together with validation, so a pitch set during validation or
            ' batch loading does not trigger UI refreshes.
            If Not DisableValidation Then
                Validate()
                MainMenuGlobal.RefreshCC()
            End If
        End Set
    End Property

    Public Overrides Function PitchVisible() As Boolean
        Return True
    End Function

    Public Overrides Function SlopeVisible() As Boolean
        Return True
    End Function

#End Region


    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            Return IEntries(
                HelpButtonUI, IsCustomRoofUnits, PitchUI, Slope,
                UIEntriesDims, UIEntriesOH, UIEntriesParapet, UIEntriesPartialEncl, UIEntriesHtRA, UIEntriesElevated
            )
        End Get
    End Property

    Public Overrides ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As Windows.HorizontalAlignment = Windows.HorizontalAlignment.Center) As ClsOutput_Collection
        Get
            Return HelpBuilders.HelpBuilder.Standard(
                UIEntries,
                $"{RoofTypeName} Roof",
                $"{RoofTypeName} Roof",
                "",
                $"A monoslope roof is one with a single slope.  If the slope is zero, then that should be modeled as a flat roof rather than a monoslope roof.",
                TOCLevel:=TOCLevel, HeaderTextHorizontalAlignment:=HeaderTextHorizontalAlignment)
        End Get
    End Property


    Public Overrides Sub Validate()
        ' The flag is raised around ValidateAllRoofTypes so that any setter it calls (such as
        ' Pitch) returns without validating or refreshing again, which would otherwise recurse.
        If Not DisableValidation _
        Then DisableValidation = True : ValidateAllRoofTypes() : DisableValidation = False
    End Sub

    ''' <summary>
    ''' On the -Y (high) side the overhang meets the wall at ridge height.
    ''' </summary>
    Protected Overrides Function OverhangHtWallNegY() As Double
        Return RHt
    End Function

    Protected Overrides Function OverhangHtEdgeNegY() As Double
        ' The slope angle is negated here, while the +Y side gets Slope as is, because the two
        ' overhangs run outward in opposite Y directions from the same roof plane.
        Return OverhangNegY().HtAtEdge(RHt, -Slope.Degrees)
    End Function

    Protected Overrides Function OverhangHtEdgePosY() As Double
        Return OverhangPosY().HtAtEdge(Eht, Slope)
    End Function

    Protected Overrides ReadOnly Property WidthSlope As Double
        Get
            ' A soffit on the +Y side lengthens the sloped run by its width: W = 50 with a 2
            ' soffit gives 52. When Overhangs or PosY is Nothing, the null-conditional yields
            ' Nothing, the comparison fails, and plain W is returned.
            If Overhangs?.PosY?.OverhangType = "Soffit" Then Return W.Feet + Overhangs.PosY.Width Else Return W.Feet
        End Get
    End Property

    Public Overrides Sub FileIO(prefix As String)
        ' The custom-roof flag is read or written under the given prefix before the fields shared
        ' by all roof types, so both share one key prefix.
        IsCustomRoofUnits.All.LineIO($"{prefix}IsCustomRoof", False)
        FileIOAllRoofTypes(prefix)
    End Sub

    Public Overrides Function Struc_Elev_List() As IEnumerable(Of Double)
        ' Elevations of interest are the ridge, Ht() and the eave, plus the parapet top measured
        ' up from the eave when a parapet exists.
        If Not Parapet.IsParapet _
        Then Return {RHt, Ht(), Eht} _
        Else Return {RHt, Ht(), Eht, Eht + Parapet.Parapet_Ht}
    End Function

    Public Overrides Function Panels() As ClsPanel_Collection
        Dim p As New ClsPanel_Collection
        ' Roof height where the +Y overhang meets its wall; it becomes the low end of the roof
        ' panel further down.
        Dim Ht_PosY_Monoslope = Overhangs.PosY.HtAtWall(Eht, SlopeValue)
        ' Each overhang quad has p1/p2 on the outer edge and p3/p4 on the wall line. With L = 100
        ' and W = 50, the -Y wall line runs at y = -25 from x = -50 to +50, and the outer edge
        ' sits one overhang width further out.
        p.AddRange(Overhangs.NegY.CreatePanels(
                        p1:=New devDept.Geometry.Point3D(-L.Feet / 2, -W.Feet / 2 - OverhangNegY.Width, OverhangHtEdgeNegY),
                        p2:=New devDept.Geometry.Point3D(+L.Feet / 2, -W.Feet / 2 - OverhangNegY.Width, OverhangHtEdgeNegY),
                        p3:=New devDept.Geometry.Point3D(-L.Feet / 2, -W.Feet / 2, OverhangHtWallNegY),
                        p4:=New devDept.Geometry.Point3D(+L.Feet / 2, -W.Feet / 2, OverhangHtWallNegY),
                        descrip:="Overhang", zone:="3", notes:=True, PanelName:="OH_-Y"))
        p.AddRange(Overhangs.PosY.CreatePanels(
                        p1:=New devDept.Geometry.Point3D(+L.Feet / 2, +W.Feet / 2 + OverhangPosY.Width, OverhangHtEdgePosY),
                        p2:=New devDept.Geometry.Point3D(-L.Feet / 2, +W.Feet / 2 + OverhangPosY.Width, OverhangHtEdgePosY),
                        p3:=New devDept.Geometry.Point3D(+L.Feet / 2, +W.Feet / 2, OverhangHtWallPosY),
                        p4:=New devDept.Geometry.Point3D(-L.Feet / 2, +W.Feet / 2, OverhangHtWallPosY),
                        descrip:="Overhang", zone:="4", notes:=True, PanelName:="OH_+Y"))
        ' End overhangs span the full Y extent including both side overhangs. Their corners take
        ' the -Y and +Y edge heights, so they follow the slope from high side to low side.
        p.AddRange(Overhangs.NegX.CreatePanels(
                        p1:=New devDept.Geometry.Point3D(-L.Feet / 2 - OverhangNegX.Width, -W.Feet / 2 - OverhangNegY.Width, OverhangHtEdgeNegY),
                        p2:=New devDept.Geometry.Point3D(-L.Feet / 2, -W.Feet / 2 - OverhangNegY.Width, OverhangHtEdgeNegY),
                        p3:=New devDept.Geometry.Point3D(-L.Feet / 2 - OverhangNegX.Width, +W.Feet / 2 + OverhangPosY.Width, OverhangHtEdgePosY),
                        p4:=New devDept.Geometry.Point3D(-L.Feet / 2, +W.Feet / 2 + OverhangPosY.Width, OverhangHtEdgePosY),
                        descrip:="Overhang", zone:="5", notes:=True, PanelName:="OH_-X"))
        p.AddRange(Overhangs.PosX.CreatePanels(
                        p1:=New devDept.Geometry.Point3D(+L.Feet / 2 + OverhangPosX.Width, -W.Feet / 2 - OverhangNegY.Width, OverhangHtEdgeNegY),
                        p2:=New devDept.Geometry.Point3D(+L.Feet / 2, -W.Feet / 2 - OverhangNegY.Width, OverhangHtEdgeNegY),
                        p3:=New devDept.Geometry.Point3D(+L.Feet / 2 + OverhangPosX.Width, +W.Feet / 2 + OverhangPosY.Width, OverhangHtEdgePosY),
                        p4:=New devDept.Geometry.Point3D(+L.Feet / 2, +W.Feet / 2 + OverhangPosY.Width, OverhangHtEdgePosY),
                        descrip:="Overhang", zone:="6", notes:=True, PanelName:="OH_+X"))

        'required because overhangs don't define the areas at the edges of the roof
        p.Add_Wall_Rect("Wall_-Y", W.Feet / 2, L.Feet / 2, L.Feet / 2, RHt, 0)
        ' The -Y wall rises to ridge height and the +Y wall to eave height, matching the monoslope
        ' direction.
        p.Add_Wall_Rect("Wall_+Y", W.Feet / 2, L.Feet / 2, L.Feet / 2, Eht, 0)
        p.Add_Wall_MonoEnd("Wall_-X", Overhangs.PosY, L.Feet / 2, RHt, Eht, W.Feet, -W.Feet / 2)
        p.Add_Wall_MonoEnd("Wall_+X", Overhangs.PosY, L.Feet / 2, RHt, Eht, W.Feet, -W.Feet / 2)

        p.Add_Roof_Monoslope(RHt, Ht_PosY_Monoslope, W.Feet, L.Feet)

        p.Add(Parapet.Generate_Panels("Monoslope", Eht, RHt, W.Feet, L.Feet))

        ' Elevated-structure panels are added into the same collection after the building itself.
        PanelsElevated(p)

        Return p
    End Function

    Public Overrides Function HtWall(WindDirection As String) As Double
        ' Only wind normal to the eave uses eave height. Every other direction, including
        ' unrecognised strings, uses ridge height.
        Select Case WindDirection
            Case "Normal to Eave"
                Return Eht
            Case "Normal to Ridge"
                Return RHt
            Case "Parallel to Ridge"
                Return RHt
            Case Else
                Return RHt
        End Select
    End Function

#Region "MWFRS Methods"
    Public Overrides Sub CreateMWFRSCh27Pt1Col()
        ' Items are cleared first, so repeated calls replace the load cases rather than add to
        ' them.
        With ASCE.Standard.MWFRSCh27Pt1Col
            .ClearItems()
            If IsCustomRoof() Then
                ' Custom roofs get one case per compass direction. The X cases swap L and W so
                ' that the along-wind and across-wind dimensions follow the wind.
                .Add("MWFRS Wind +Y Direction", SlopeValue, L.Feet, W.Feet, Ht(), RoofArea.SquareFeet, "Wind Dir +Y", Building, WallElevations(RHt))
                .Add("MWFRS Wind -Y Direction", SlopeValue, L.Feet, W.Feet, Ht(), RoofArea.SquareFeet, "Wind Dir -Y", Building, WallElevations(Eht))
                .Add("MWFRS Wind +X Direction", SlopeValue, W.Feet, L.Feet, Ht(), RoofArea.SquareFeet, "Wind Dir +X", Building, WallElevations(RHt))
                .Add("MWFRS Wind -X Direction", SlopeValue, W.Feet, L.Feet, Ht(), RoofArea.SquareFeet, "Wind Dir -X", Building, WallElevations(RHt))
            Else
                ' Standard roofs get three cases; only the case normal to the eave uses eave
                ' height for the wall elevations.
                .Add("MWFRS Wind Normal to Ridge", SlopeValue, L.Feet, W.Feet, Ht(), RoofArea.SquareFeet, "Normal to Ridge", Building, WallElevations(RHt))
                .Add("MWFRS Wind Normal to Eave", SlopeValue, L.Feet, W.Feet, Ht(), RoofArea.SquareFeet, "Normal to Eave", Building, WallElevations(Eht))
                .Add("MWFRS Wind Parallel to Ridge", SlopeValue, W.Feet, L.Feet, Ht(), RoofArea.SquareFeet, "Parallel to Ridge", Building, WallElevations(RHt))
            End If
        End With
    End Sub

#End Region

End Class

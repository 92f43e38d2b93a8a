' Defines the single-ridge gabled roof: its input entries, defaults, file I/O and the 3D panels
' for walls, roof, overhangs, parapet and elevated parts. Panels is the entry point; it calls
' PanelsWall first because that method may move RidgeOffset, then PanelsOverhang and PanelsRoof,
' which read the ridge line at y = RidgeOffset and height RHt. Eave heights come from EHtNegY and
' EHtPosY, so the two slopes can differ. The shared state is the inherited dimension objects W, L,
' RidgeOffset and the overhang collection, which every panel method reads.
Imports System.Reflection.Emit
Imports System.Windows
Imports ZalsaDex
Imports ZalsaDex.ValretroFunctions

<Serializable>
Public Class ClsGabled
    Inherits EnclosedRoofTypeBase
    Implements IUserInput

    Public Property ShowOverhang As Boolean = True
    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            Return (New Object() {HelpButtonUI, IsCustomRoofUnits,
                    RidgeOffset, UIEntriesDims, UIEntriesSlope,
                    UIEntriesOH, UIEntriesParapet, UIEntriesPartialEncl, UIEntriesHtRA,
                    UIEntriesTransFrames, UIEntriesElevated}).IEntries
        End Get
    End Property
    Public Overrides ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection
        Get
            Return HelpBuilders.HelpBuilder.Standard(UIEntries, $"{RoofTypeName} Roof", $"{RoofTypeName} Roof", "", "A gabled roof is defined by either entering the ridge height or specifying the slope of the roof, and the ridge height is automatically calculated. ",, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

    Public Overrides Sub Validate()
        ' DisableValidation guards against re-entry: while ValidateAllRoofTypes runs, any nested
        ' Validate call does nothing, and the flag is cleared afterwards.
        If Not DisableValidation Then
            DisableValidation = True

            ValidateAllRoofTypes()
            DisableValidation = False
        End If
    End Sub

    Public Overrides Function HtWall(WindDirection As String) As Double
        ' For wind parallel to the ridge the gable end faces the wind, so the ridge height is
        ' used; any other direction string falls through to the eave height.
        If WindDirection = "Parallel to Ridge" Then
            Return RHt
        Else
            Return Eht
        End If
    End Function

    Public Sub New()
        Header = "Gabled Roof"
        RoofTypeName = "Gabled"
        Overhangs = New ClsOverhang_Collection("Gabled")
        ' These defaults give a 50 ft wide, 100 ft long building with a 20 ft eave and a 25 ft
        ' ridge.
        WidthSlopeTypeSelected = 1 'Change default to 1 = slope
        ShowOverhang = False
        'The fields are set IN THE ORDER that they appear In the Control/InputFile
        'Dimensions - off
        W.Feet.Value = 50
        L.Feet.Value = 100

        ' The backing fields are set directly rather than through the properties, before
        ' DisableValidation is cleared below.
        _Eht = 20
        _RHt = 25
        _Pitch = 1
        _SlopeValue = 10
        _Htman = 0
        _RAman = 0
        DisableValidation = False

        'Ridge Offset - off
        'Pitch - on
        'Ht (Htman) - off
        'EHt  - on
        'RHt - on
        'Overhang - off
        'Parapet - off
        'Elevated - off
        'Enclosure - off
        'Theta - off
        'SlopeLeft Right Ridge Up/Down - off 
        'MANSARD  - off 
        'RA (RAman) --- initial value = 0, if 0 then UI = off
    End Sub
    Public Overrides Sub FileIO(prefix As String)
        FileIOAllRoofTypes(prefix)
        FileIOTransverseFrames(prefix)
        IsCustomRoofUnits.All.LineIO(prefix & "IsCustomRoof", False)
        RidgeOffset.Feet.LineIO($"{prefix}RidgeOffset", 0)
        EHtNegY.Feet.LineIO($"{prefix}EHtNegY", 0)
        EHtPosY.Feet.LineIO($"{prefix}EHtPosY", 0)
        ' The two slope values are only read or written for a custom roof, so files for other
        ' roofs carry no SlopeNegY or SlopePosY lines.
        If IsCustomRoof() Then
            SlopeNegY.Degrees.LineIO($"{prefix}SlopeNegY", 0)
            SlopePosY.Degrees.LineIO($"{prefix}SlopePosY", 0)
        End If

    End Sub

    Public Overrides Function Panels() As ClsPanel_Collection
        Dim RetVal As New ClsPanel_Collection
        ' The walls are built first because PanelsWall clamps RidgeOffset, which the overhang
        ' panels read.
        Dim Walls As ClsPanel_Collection = PanelsWall()
        RetVal.AddRange(PanelsOverhang)
        RetVal.AddRange(Walls)
        RetVal.AddRange(PanelsRoof())
        RetVal.Add(Parapet.Generate_Panels("Gabled", Eht, RHt, W.Feet, L.Feet))
        'ELEVATED STRUCTURE
        PanelsElevated(RetVal)
        Return RetVal
    End Function
    Private Function PanelsRoof() As ClsPanel_Collection
        Dim RetVal As New ClsPanel_Collection

        ' Each roof face is a trapezoid from its eave at y = -W/2 or +W/2 up to the ridge line at
        ' y = RidgeOffset and height RHt, spanning the full length from x = -L/2 to +L/2.
        RetVal.Add(New ClsPanel("Roof_-Y", "Trapezoid", New devDept.Geometry.Point3D(-L.Feet / 2, -W.Feet / 2, OverhangHtWallNegY()),
                  New devDept.Geometry.Point3D(L.Feet / 2, -W.Feet / 2, OverhangHtWallNegY()),
                  New devDept.Geometry.Point3D(-L.Feet / 2, RidgeOffset.Feet, RHt),
                  New devDept.Geometry.Point3D(L.Feet / 2, RidgeOffset.Feet, RHt),
                  "Roof", "1") With {.MWFRSComponent = "Roof"})
        RetVal.Add(New ClsPanel("Roof_+Y", "Trapezoid",
                  New devDept.Geometry.Point3D(L.Feet / 2, W.Feet / 2, OverhangHtWallPosY),
                  New devDept.Geometry.Point3D(-L.Feet / 2, W.Feet / 2, OverhangHtWallPosY),
                  New devDept.Geometry.Point3D(L.Feet / 2, RidgeOffset.Feet, RHt),
                  New devDept.Geometry.Point3D(-L.Feet / 2, RidgeOffset.Feet, RHt),
                  "Roof", "2") With {.MWFRSComponent = "Roof"})
        Return RetVal
    End Function
    Private Function PanelsOverhang() As ClsPanel_Collection
        Dim RetVal As New ClsPanel_Collection
        'NegX
        RetVal.AddRange(Overhangs.NegX.CreatePanels(New devDept.Geometry.Point3D(-L.Feet / 2 - OverhangNegX.Width, -W.Feet / 2 - OverhangNegY.Width, OverhangHtEdgeNegY()),
                                     New devDept.Geometry.Point3D(-L.Feet / 2, -W.Feet / 2 - OverhangNegY.Width, OverhangHtEdgeNegY()),
                                     New devDept.Geometry.Point3D(-L.Feet / 2 - OverhangNegX.Width, RidgeOffset.Feet, RHt),
                                     New devDept.Geometry.Point3D(-L.Feet / 2, RidgeOffset.Feet, RHt),
                                     "Overhang", "5", True, "OH_-X-Y"))

        RetVal.AddRange(Overhangs.NegX.CreatePanels(New devDept.Geometry.Point3D(-L.Feet / 2 - OverhangNegX.Width, W.Feet / 2 + OverhangPosY.Width, OverhangHtEdgePosY()),
                                     New devDept.Geometry.Point3D(-L.Feet / 2, W.Feet / 2 + OverhangPosY.Width, OverhangHtEdgePosY()),
                                     New devDept.Geometry.Point3D(-L.Feet / 2 - OverhangNegX.Width, RidgeOffset.Feet, RHt),
                                     New devDept.Geometry.Point3D(-L.Feet / 2, RidgeOffset.Feet, RHt),
                                     "Overhang", "7", True, "OH_-X+Y"))
        'PosX
        RetVal.AddRange(Overhangs.PosX.CreatePanels(New devDept.Geometry.Point3D(L.Feet / 2 + OverhangPosX.Width, -W.Feet / 2 - OverhangNegY.Width, OverhangHtEdgeNegY),
                                     New devDept.Geometry.Point3D(L.Feet / 2, -W.Feet / 2 - OverhangNegY.Width, OverhangHtEdgeNegY()),
                                     New devDept.Geometry.Point3D(L.Feet / 2 + OverhangPosX.Width, RidgeOffset.Feet, RHt),
                                     New devDept.Geometry.Point3D(L.Feet / 2, RidgeOffset.Feet, RHt),
                                     "Overhang", "6", True, "OH_+X-Y"))

        RetVal.AddRange(Overhangs.PosX.CreatePanels(New devDept.Geometry.Point3D(L.Feet / 2 + OverhangPosX.Width, W.Feet / 2 + OverhangPosY.Width, OverhangHtEdgePosY()),
                                     New devDept.Geometry.Point3D(L.Feet / 2, W.Feet / 2 + OverhangPosY.Width, OverhangHtEdgePosY()),
                                     New devDept.Geometry.Point3D(L.Feet / 2 + OverhangPosX.Width, RidgeOffset.Feet, RHt),
                                     New devDept.Geometry.Point3D(L.Feet / 2, RidgeOffset.Feet, RHt),
                                     "Overhang", "8", True, "OH_+X+Y"))
        'NegY
        RetVal.AddRange(Overhangs.NegY.CreatePanels(New devDept.Geometry.Point3D(-L.Feet / 2, -W.Feet / 2 - OverhangNegY.Width, OverhangHtEdgeNegY()),
                                     New devDept.Geometry.Point3D(L.Feet / 2, -W.Feet / 2 - OverhangNegY.Width, OverhangHtEdgeNegY()),
                                     New devDept.Geometry.Point3D(-L.Feet / 2, -W.Feet / 2, OverhangHtWallNegY()),
                                     New devDept.Geometry.Point3D(L.Feet / 2, -W.Feet / 2, OverhangHtWallNegY()),
                                     "Overhang", "3", True, "OH_-Y"))
        RetVal.AddRange(Overhangs.PosY.CreatePanels(New devDept.Geometry.Point3D(L.Feet / 2, W.Feet / 2 + OverhangPosY.Width, OverhangHtEdgePosY()),
                                     New devDept.Geometry.Point3D(-L.Feet / 2, W.Feet / 2 + OverhangPosY.Width, OverhangHtEdgePosY()),
                                     New devDept.Geometry.Point3D(L.Feet / 2, W.Feet / 2, OverhangHtWallPosY()),
                                     New devDept.Geometry.Point3D(-L.Feet / 2, W.Feet / 2, OverhangHtWallPosY()),
                                     "Overhang", "4", True, "OH_+Y"))
        Return RetVal
    End Function
    Private Function PanelsWall() As ClsPanel_Collection
        ' With a zero width or length no walls are built, and the ridge clamp below is also
        ' skipped.
        If IsZero(W.Feet) OrElse IsZero(L.Feet) Then Return New ClsPanel_Collection

        Dim WallList As New ClsWallCollection

        ' Keeps the ridge strictly inside the footprint by 0.1 ft; with W = 50 and RidgeOffset =
        ' 30 the offset becomes 24.9, and with -30 it becomes -24.9. The stored value is changed,
        ' so the overhang and roof panels built afterwards use it.
        If IsGreaterThanOrEqual(RidgeOffset.Feet.Value, W.Feet / 2) Then RidgeOffset.Feet.Value = W.Feet / 2 - 0.1
        If IsLessThanOrEqual(RidgeOffset.Feet.Value, -W.Feet / 2) Then RidgeOffset.Feet.Value = -W.Feet / 2 + 0.1

        ' The two long walls lie along X at y = -W/2 and y = +W/2, each of length L and a constant
        ' height equal to its own eave height.
        WallList.Add(New ClsWall(New devDept.Geometry.Point2D(-L.Feet / 2, -W.Feet / 2),
                                  devDept.Geometry.Vector2D.AxisX, L.Feet, EHtNegY.Feet, EHtNegY.Feet, 0, 0))
        WallList.Add(New ClsWall(New devDept.Geometry.Point2D(-L.Feet / 2, W.Feet / 2),
                          devDept.Geometry.Vector2D.AxisX, L.Feet, EHtPosY.Feet, EHtPosY.Feet, 0, 0))

        ' The gable end walls lie along Y at x = -L/2 and x = +L/2, rising from EHtNegY to RHt and
        ' back to EHtPosY. The last argument equals the distance from the wall's start at -W/2 to
        ' the ridge line; with W = 50 and RidgeOffset = 0 it is 25.
        WallList.Add(New ClsWall(New devDept.Geometry.Point2D(-L.Feet / 2, -W.Feet / 2), devDept.Geometry.Vector2D.AxisY, W.Feet, EHtNegY.Feet, RHt, EHtPosY.Feet, OverhangNegY.WidthSoffit, OverhangPosY.WidthSoffit, W.Feet / 2 + RidgeOffset.Feet))
        WallList.Add(New ClsWall(New devDept.Geometry.Point2D(L.Feet / 2, -W.Feet / 2), devDept.Geometry.Vector2D.AxisY, W.Feet, EHtNegY.Feet, RHt, EHtPosY.Feet, OverhangNegY.WidthSoffit, OverhangPosY.WidthSoffit, W.Feet / 2 + RidgeOffset.Feet))
        Return WallList.Panels("Wall")
    End Function

End Class

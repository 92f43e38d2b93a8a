' Models a flat roof in which a single roof height, Eht, sets the ridge height, both edge heights
' and every overhang height, with slope fixed at 0. Panels builds the four overhangs, four walls,
' a single roof panel and the parapet panels, then applies elevation. Setting Eht or RHt calls
' Validate, and DisableValidation keeps that from recursing.
Imports System.Windows.Media
Imports ZalsaDex
Imports devDept.Geometry
Imports ZalsaDex.Extensions
Imports ZalsaDex.Generic
Imports ZalsaDex.PublicConst
Imports ZalsaDex.PublicTools
Imports ZalsaDex.PublicUnits
Imports HelpBuilder = ZalsaDex.HelpBuilders.HelpBuilder
Imports UIEntry = ZalsaDex.UIEntry
<Serializable()> Public Class ClsFlat
    Inherits EnclosedRoofTypeBase
    Implements IUserInput

    ''' <summary>
    ''' The custom-roof flag is handled before the fields shared by all roof types.
    ''' </summary>
    Public Overrides Sub FileIO(prefix As String)
        IsCustomRoofUnits.All.LineIO(prefix & "IsCustomRoof", False)
        FileIOAllRoofTypes(prefix)

    End Sub
    ''' <summary>
    ''' Each overhang is placed from four corners pushed outward by its width, all at Eht. The
    ''' X-side overhangs span the full width including the Y overhangs, so the corners are covered.
    ''' Walls rise from 0 to Eht, and one roof trapezoid covers the whole roof. PanelsElevated comes
    ''' last so it applies to every panel already added.
    ''' </summary>
    Public Overrides Function Panels() As ClsPanel_Collection
        Dim PanelCol As New ClsPanel_Collection
        PanelCol.AddRange(Overhangs.NegY.CreatePanels(New Point3D(-L.Feet / 2, -W.Feet / 2 - OverhangNegY.Width, OverhangHtEdgeNegY), New Point3D(L.Feet / 2, -W.Feet / 2 - OverhangNegY.Width, OverhangHtEdgeNegY), New Point3D(-L.Feet / 2, -W.Feet / 2, OverhangHtWallNegY), New Point3D(L.Feet / 2, -W.Feet / 2, OverhangHtWallNegY), "Overhang", "3", True, "OH_-Y"))
        PanelCol.AddRange(Overhangs.PosY.CreatePanels(New Point3D(L.Feet / 2, W.Feet / 2 + OverhangPosY.Width, OverhangHtEdgePosY), New Point3D(-L.Feet / 2, W.Feet / 2 + OverhangPosY.Width, OverhangHtEdgePosY), New Point3D(L.Feet / 2, W.Feet / 2, OverhangHtEdgePosY), New Point3D(-L.Feet / 2, W.Feet / 2, OverhangHtEdgePosY), "Overhang", "4", True, "OH_+Y"))
        PanelCol.AddRange(Overhangs.NegX.CreatePanels(New Point3D(-L.Feet / 2 - OverhangNegX.Width, -W.Feet / 2 - OverhangNegY.Width, OverhangHtEdgeNegY), New Point3D(-L.Feet / 2, -W.Feet / 2 - OverhangNegY.Width, OverhangHtEdgeNegY), New Point3D(-L.Feet / 2 - OverhangNegX.Width, W.Feet / 2 + OverhangPosY.Width, OverhangHtEdgePosY), New Point3D(-L.Feet / 2, W.Feet / 2 + OverhangPosY.Width, OverhangHtEdgePosY), "Overhang", "5", True, "OH_-X"))
        PanelCol.AddRange(Overhangs.PosX.CreatePanels(New Point3D(L.Feet / 2 + OverhangPosX.Width, -W.Feet / 2 - OverhangNegY.Width, OverhangHtEdgeNegY), New Point3D(L.Feet / 2, -W.Feet / 2 - OverhangNegY.Width, OverhangHtEdgeNegY), New Point3D(L.Feet / 2 + OverhangPosX.Width, W.Feet / 2 + OverhangPosY.Width, OverhangHtEdgePosY), New Point3D(L.Feet / 2, W.Feet / 2 + OverhangPosY.Width, OverhangHtEdgePosY), "Overhang", "6", True, "OH_+X"))

        PanelCol.Add_Wall_Rect("Wall_-Y", W.Feet / 2, L.Feet / 2, L.Feet / 2, Eht, 0)
        PanelCol.Add_Wall_Rect("Wall_+Y", W.Feet / 2, L.Feet / 2, L.Feet / 2, Eht, 0)
        PanelCol.Add_Wall_Rect("Wall_+X", L.Feet / 2, W.Feet / 2, W.Feet / 2, Eht, 0)
        PanelCol.Add_Wall_Rect("Wall_-X", L.Feet / 2, W.Feet / 2, W.Feet / 2, Eht, 0)
        PanelCol.Add_Roof_Trap("Roof_-Y", Eht, Eht, W.Feet / 2, 0, L.Feet / 2, L.Feet / 2, L.Feet / 2, L.Feet / 2)
        PanelCol.Add(Parapet.Generate_Panels("Flat", Eht, Eht, W.Feet, L.Feet))
        PanelsElevated(PanelCol)

        Return PanelCol
    End Function


    ''' <summary>
    ''' Splits the roof at Y = 0 into two trapezoids, -Y and +Y, with gabled-end overhangs. Walls
    ''' and parapet are not included.
    ''' </summary>
    Public Function Generate_Panels_RoofSplit() As ClsPanel_Collection
        Dim PanelCol As New ClsPanel_Collection
        PanelCol.Add_Overhang_GabledEnds(Overhangs, Eht, Eht, L.Feet, W.Feet, 0)
        PanelCol.Add_Roof_Trap("Roof_-Y", Eht, Eht, 0, -W.Feet / 2, L.Feet / 2, L.Feet / 2, L.Feet / 2, L.Feet / 2)
        PanelCol.Add_Roof_Trap("Roof_+Y", Eht, Eht, W.Feet / 2, 0, L.Feet / 2, L.Feet / 2, L.Feet / 2, L.Feet / 2)

        Return PanelCol

    End Function

    ''' <summary>
    ''' Lists elevations from the top down, each raised by Helev. With Eht 50, Helev 0 and a 3
    ''' parapet, the result is {53, 50, 0}; without a parapet it is {50, 0}.
    ''' </summary>
    Public Overrides Function Struc_Elev_List() As IEnumerable(Of Double)
        If Not Parapet.IsParapet Then
            Return {Eht + Helev.Feet, 0 + Helev.Feet}
        Else
            Return {Eht + Parapet.Parapet_Ht + Helev.Feet, Eht + Helev.Feet, 0 + Helev.Feet}
        End If
    End Function

    ''' <summary>
    ''' The user's height is used only when the override is on and the structure is named
    ''' "Building"; otherwise the roof height is the mean roof height. VB's And evaluates both
    ''' sides, so ASCE.Standard.Structure is read even when Htover is False.
    ''' </summary>
    Public Overrides Function Ht(Optional Output As ClsOutput_Collection = Nothing) As Double
        If Htover And ASCE.Standard.Structure.Name = "Building" Then
            If Output IsNot Nothing Then Output.Add("h", "Mean Roof Height manually specified by User", Htman, "ENGLISH", Unit.Length.Ft_m_3places)
            Return Htman
        Else
            If Output IsNot Nothing Then Output.Add("h", "Mean Roof Height", Eht, "ENGLISH", Unit.Length.Ft_m_3places)
            Return Eht
        End If

    End Function

    ''' <summary>
    ''' On a flat roof, overhang wall and edge heights all equal the roof height.
    ''' </summary>
    Protected Overrides Function OverhangHtWallNegY() As Double
        Return Eht
    End Function

    Protected Overrides Function OverhangHtEdgeNegY() As Double
        Return Eht
    End Function

    Protected Overrides Function OverhangHtEdgePosY() As Double
        Return Eht
    End Function

    ''' <summary>
    ''' Only the shared roof-type checks apply; the guard is needed because the Eht setter calls
    ''' back into Validate.
    ''' </summary>
    Public Overrides Sub Validate()

        If DisableValidation Then Exit Sub
        DisableValidation = True
        ValidateAllRoofTypes()
        DisableValidation = False

    End Sub


    ''' <summary>
    ''' Defaults are a 50 × 100 ft plan at 50 ft height. _Eht is written directly so Validate does
    ''' not run mid-construction. Slope and ridge-height checks are off because RHt simply mirrors
    ''' Eht.
    ''' </summary>
    Public Sub New()

        MyBase.New()
        EhtUI = New UIEntry(Me, NameOf(Eht), UITypes.Text, Unit.Length.Ft_m_3places, "RfHt", "Enter the height of the roof relative to the bottom of the building.  ") With {
                .Description = "Roof Height",
                .Col0Color = Brushes.Bisque}

        Header = "Flat Roof"
        RoofTypeName = "Flat"
        ShowOverhang = False
        Overhangs = New ClsOverhang_Collection("Flat")
        WidthSlopeTypeSelected = WidthSlopeType.Eht_Rht

        Slope_Validation = False
        RHt_Validation = False
        W.Feet.Value = 50
        L.Feet.Value = 100

        _Eht = 50
        _Htman = 0
        _RAman = 0

        DisableValidation = False
    End Sub

    ''' <summary>
    ''' The default of True is overridden to False by this class's constructor.
    ''' </summary>
    Public Property ShowOverhang As Boolean = True

    Public Overrides Property SlopeValue As Double
        Get
            Return 0
        End Get
        Set(value As Double)

        End Set
    End Property

    ''' <summary>
    ''' Routes through Eht, so setting the ridge height also triggers validation.
    ''' </summary>
    Public Overrides Property RHt As Double
        Get
            Return Eht
        End Get
        Set(value As Double)
            Eht = value
        End Set
    End Property

    ''' <summary>
    ''' Each assignment runs Validate immediately.
    ''' </summary>
    Public Overrides Property Eht As Double
        Get
            Return _Eht
        End Get

        Set(Value As Double)
            _Eht = Value
            Validate()
        End Set

    End Property

    Public Overrides Property EhtUI As UIEntry

    ''' <summary>
    ''' Both edge heights follow Eht, and assigned values are ignored.
    ''' </summary>
    Public Overrides Property EHtNegYVal As Double
        Get
            Return Eht
        End Get
        Set(value As Double)

        End Set
    End Property
    Public Overrides Property EHtPosYVal As Double
        Get
            Return Eht
        End Get
        Set(value As Double)

        End Set
    End Property

    Protected Overrides ReadOnly Property IsCustomRoofToolTip As String
        Get
            Return $"Checking this box will allow you to specify different overhangs on each of the four sides of the building.{vbCrLf}{vbCrLf}This Feature only available in the ZalsaFen Ultimate Version and only applicable to Gabled, Monoslope and Flat roofs."
        End Get
    End Property

    ''' <summary>
    ''' Single entries and shared groups are passed together as Object values to IEntries to build
    ''' the input list.
    ''' </summary>
    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            Return IEntries(New Object() {HelpButtonUI, IsCustomRoofUnits, EhtUI, W, L, UIEntriesOH, UIEntriesParapet, UIEntriesPartialEncl, UIEntriesHtRA, UIEntriesElevated})
        End Get
    End Property

    Public Overrides ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection
        Get
            Return HelpBuilder.Standard(UIEntries, $"{RoofTypeName} Roof", $"{RoofTypeName} Roof", "", "A flat roof is one in which the roof is completely flat with no slope.  It is preferable to use a flat roof rather than specifying as a monoslope with zero slope.", Nothing, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property


End Class

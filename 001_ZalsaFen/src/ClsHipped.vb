' Models a hipped roof over a rectangular enclosed building: it holds the hip ridge length and
' hipped-end slope as user entries, checks them, reads and writes them, and builds the 3D wall,
' roof and overhang panels. The ridge length, end slope and end pitch are linked through getter
' and setter delegates set in the constructor, so editing one recomputes the others from L, RHt
' and EHt_Wall. When the custom box is off, the end slope follows the side slope and the ridge
' length is derived from it. Panels gathers walls, then roof, then overhangs, then elevated parts,
' centred on the origin with L along X and W along Y.
Imports System.Drawing.Design
Imports System.Math
Imports System.Windows
Imports System.Windows.Media
Imports devDept.Eyeshot.Translators
Imports devDept.Geometry
Imports ZalsaDex
Imports ZalsaDex.HelpBuilders
Imports ZalsaDex.PublicUnits
Imports ZalsaDex.Units

<Serializable>
Public Class ClsHipped
    Inherits EnclosedRoofTypeBase
    Implements IUserInput

#Region "Properties"

    ''' <summary>
    ''' True when no CustomHip entry exists, otherwise mirrors its checkbox; each derived getter and
    ''' enable rule in the constructor branches on this.
    ''' </summary>
    Public ReadOnly Property IsCustomHip As Boolean
        Get
            Return If(CustomHip Is Nothing, True, CustomHip?.All.Value)
        End Get
    End Property

    Private _CustomHipVal As Boolean = False

    Public Property CustomHipVal As Boolean
        Get
            Return _CustomHipVal
        End Get
        Set(value As Boolean)
            _CustomHipVal = value
            ' Recomputes the ridge from the current end slope whenever the flag is set: ridge = L
            ' minus twice the horizontal run of one hipped end, where run = (RHt - EHt_Wall) /
            ' tan(end slope). Example: L 100 ft, rise 5 ft, 45 degrees gives 100 - 2 * 5 = 90 ft.
            HipLen.Feet.Value = L.Feet - 2 * (RHt - EHt_Wall) / Tan(End_Slope.Radians)
            Validate()
        End Set
    End Property

    ''' <summary>
    ''' Checkbox entry whose stored value is routed to CustomHipVal through BaseOverride in the
    ''' constructor, so ticking it runs the recalculation and Validate above.
    ''' </summary>
    Public Property CustomHip As [Boolean]

    Public Property HipLen As Length

    Public Property End_Slope As Angular

    Public Property End_Pitch As Angular

#End Region

    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            ' The order of this array is the order the entries are listed; the hip entries sit
            ' between the plan dimensions and the overhangs.
            Return (New Object() {HelpButtonUI, UIEntriesSlope, UIEntriesDims, CustomHip, HipLen, End_Pitch, End_Slope, UIEntriesOH, UIEntriesParapet, UIEntriesPartialEncl, UIEntriesHtRA, UIEntriesTransFrames, UIEntriesElevated}).IEntries
        End Get
    End Property

    Public Overrides ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection
        Get
            Return HelpBuilder.Standard(UIEntries, "Hipped Roof", "Hipped Roof", $"", $"A hipped roof is similar to a gabled roof, except that it is hipped on each end.", Nothing, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

    Public Overrides Sub Validate()
        ' DisableValidation acts as a re-entrancy guard: any call to Validate made while it is
        ' set, such as one triggered by the property-changed events below, returns at once.
        If DisableValidation Then Exit Sub
        DisableValidation = True
        MyBase.ClearErrorsAll()

        ValidateAllRoofTypes()

        ' The ridge must lie strictly between 0 and L; a ridge equal to L would leave no
        ' horizontal run for the hipped ends. On the upper bound both HipLen and L are flagged,
        ' the L message quoting the current ridge in feet.
        If HipLen.Feet >= L.Feet Then
            HipLen.AddError($"The HipLen must be < L ({L.DisplayUnit})")
            L.AddError($"The L must be > HipLen ({Unit.Length.Ft_m_3places.SendStrToForm(HipLen.Feet, True, False)})")
        ElseIf HipLen.Feet <= 0 Then
            HipLen.AddError("The HipLen must be > 0")
        End If

        ' Notification comes after the errors are set so that bound views refresh with the new
        ' error state; End_Pitch is raised separately because its value is read through End_Slope.
        IEntryHelper.RaisePropertyChangedAll(Me)

        End_Pitch?.RaisePropertyChanged()

        DisableValidation = False
    End Sub

    Public Sub New()
        CustomHip = New [Boolean](Me, "Custom", "Custom dimensions for Hipped End",
                                "If unchecked then the slope of the end is forced to be the same as the slope on the sides. If checked then custom end dimensions can be specified. Please note that if there are overhangs and the hipped end has a different slope than the side, the overhang on the end is modified to match the slope of the sides so that they will join at the corners.",
                                NameOf(CustomHip)) With {.BaseOverride = NameOf(CustomHipVal), .Col0Color = Brushes.LightCyan}

        ' When not custom, the getter works in inches: L 100 ft = 1200 in, rise 5 ft and a 45
        ' degree side slope give 1200 - 2 * 5 * 12 / 1 = 1080 in, i.e. 90 ft. The entry is
        ' editable only in custom mode.
        HipLen = New Length(Me, Html.Subscript("L", "hip"), "Ridge Hipped Length",
                            "Enter the length of the ridge, which would be >= 0",
                            PublicConst.Sign.Positive, NameOf(HipLen)) With {.Col0Color = Brushes.LightCyan, .SetDefaultFeetMeters = True, .SetEnable = Function(x As ClsHipped) x.IsCustomHip,
                                                                                                         .BaseOverrideGet = Function(x As ClsHipped) If(x.IsCustomHip, CDbl(x.HipLen.NativeValue), x.L.Inches - (2 * (x.RHt - x.EHt_Wall) * 12) / Math.Tan(x.End_Slope.Radians))}

        ' In custom mode the angle is back-solved from the ridge as atan(rise / half of (L -
        ' HipLen)) in degrees, so L 100, HipLen 90 and rise 5 give atan(5 / 5) = 45 degrees;
        ' otherwise the side slope is returned. The setter is the inverse and writes HipLen
        ' instead of storing an angle.
        End_Slope = New Angular(Me, Html.Subscript("θ", "hip"), "Hipped End Slope of Roof",
                                "The calculated slope of the roof hipped end.", PublicConst.Sign.Positive, NameOf(End_Slope)) With {.Col0Color = Brushes.LightCyan, .SetEnable = Function(x As ClsHipped) x.IsCustomHip,
                                                                                                                                .BaseOverrideGet = Function(x As ClsHipped) If(x.IsCustomHip, Atan((x.RHt - x.EHt_Wall) / (0.5 * (x.L.Feet - x.HipLen.Feet))) * 180 / Math.PI, x.Slope.Degrees.Value),
                                                                                                                                .BaseOverrideSet = Sub(x As ClsHipped, Value As Double) x.HipLen.Feet.Value = x.L.Feet - 2 * (x.RHt - x.EHt_Wall) / Tan(Value * Math.PI / 180)}


        ' Holds no value of its own: the getter returns End_Slope's degrees and the setter writes
        ' into them, so pitch and end slope always show the same angle.
        End_Pitch = New Angular(Me, Html.Subscript("Pitch", "hip"), "Hipped End Slope of Roof",
                                "The calculated pitch of the roof hipped end.", PublicConst.Sign.Positive, NameOf(End_Pitch)) With {.Col0Color = Brushes.LightCyan, .BaseOverrideGet = Function(x As ClsHipped) x.End_Slope.Degrees,
                                                                                                                        .BaseOverrideSet = Sub(x As ClsHipped, Value As Double) x.End_Slope.Degrees.Value = Value,
                                                                                                                        .SetDefaultPitch = True, .SetEnable = Function(x As ClsHipped) x.IsCustomHip
                                                                                                               }

        Header = "Hipped Roof"
        RoofTypeName = "Hipped"
        Overhangs = New ClsOverhang_Collection("Hipped")
        ' Defaults describe a 50 by 100 ft building with a 20 ft eave and 25 ft ridge height; the
        ' heights are assigned through backing fields rather than their properties.
        WidthSlopeTypeSelected = 1

        W.Feet.Value = 50
        L.Feet.Value = 100

        _Eht = 20
        _RHt = 25
        _Pitch = 10
        _Htman = 0
        _RAman = 0

        ' A 25 ft ridge on the 100 ft length leaves 37.5 ft of hipped end on each side.
        HipLen.Feet.Value = 25

        ' Clearing the flag last lets Validate run once every default above is in place.
        DisableValidation = False
    End Sub

    Public Overrides Sub FileIO(prefix As String)
        ' Shared roof fields are handled first; the two hip values follow under keys built from
        ' the prefix, so the same prefix must be used when reading and writing.
        FileIOAllRoofTypes(prefix)

        HipLen.Feet.LineIO(prefix & "Hip_Len", 40)
        CustomHip.All.LineIO(prefix & "CustomHip", False)
    End Sub

#Region "Shape Determination"

    Public Overrides Function Panels() As ClsPanel_Collection
        Dim Collection As New ClsPanel_Collection

        If Overhangs.Y Is Nothing Then
            Dim temp = Eht
        Else
            Overhangs.Y.HtAtWall(Eht, SlopeValue)
        End If
        Dim temp2 = RHt

        ' The AddRange order fixes the panel order in the result; elevated panels are appended to
        ' the same collection last.
        Collection.AddRange(PanelsWall)
        Collection.AddRange(PanelsRoof)
        Collection.AddRange(PanelsOverhang)
        PanelsElevated(Collection)

        Return Collection
    End Function

    Private Function PanelsWall() As ClsPanel_Collection
        ' A footprint side under 0.01 ft yields no walls at all rather than zero-length ones.
        If W.Feet.IsZero(0.01) OrElse L.Feet.IsZero(0.01) Then Return New ClsPanel_Collection

        Dim WallDefCol As New ClsWallCollection

        With WallDefCol
            ' The two long walls run along X at y = -W/2 and +W/2 with flat tops at their own eave
            ' heights; the two end walls run along Y at x = -L/2 and +L/2 and rise from the -Y
            ' eave height to the +Y one.
            .Add(New ClsWall(New Point2D(-L.Feet / 2, -W.Feet / 2), Vector2D.AxisX, L.Feet, EHtNegY.Feet, EHtNegY.Feet, 0, 0))
            .Add(New ClsWall(New Point2D(-L.Feet / 2, W.Feet / 2), Vector2D.AxisX, L.Feet, EHtPosY.Feet, EHtPosY.Feet, 0, 0))
            .Add(New ClsWall(New Point2D(-L.Feet / 2, -W.Feet / 2), Vector2D.AxisY, W.Feet, EHtNegY.Feet, EHtPosY.Feet, 0, 0))
            .Add(New ClsWall(New Point2D(L.Feet / 2, -W.Feet / 2), Vector2D.AxisY, W.Feet, EHtNegY.Feet, EHtPosY.Feet, 0, 0))
        End With

        Return WallDefCol.Panels("Wall")
    End Function

    Private Function PanelsRoof() As ClsPanel_Collection
        Dim Collection As New ClsPanel_Collection

        ' Each long side is a trapezoid from its full-length eave edge at the overhang wall height
        ' up to the ridge, which spans -HipLen/2 to +HipLen/2 at height RHt and sits at y =
        ' RidgeOffset. The +Y panel lists its points in the reverse x direction of the -Y panel.
        Collection.Add(New ClsPanel("Roof_-Y", "Trapezoid",
                                    New Point3D(-L.Feet / 2, -W.Feet / 2, OverhangHtWallNegY),
                                    New Point3D(L.Feet / 2, -W.Feet / 2, OverhangHtWallNegY),
                                    New Point3D(-HipLen.Feet / 2, RidgeOffset.Feet, RHt),
                                    New Point3D(HipLen.Feet / 2, RidgeOffset.Feet, RHt), "Roof", "1") With {.MWFRSComponent = "Roof"})
        Collection.Add(New ClsPanel("Roof_+Y", "Trapezoid",
                                    New Point3D(L.Feet / 2, W.Feet / 2, OverhangHtWallPosY),
                                    New Point3D(-L.Feet / 2, W.Feet / 2, OverhangHtWallPosY),
                                    New Point3D(HipLen.Feet / 2, RidgeOffset.Feet, RHt),
                                    New Point3D(-HipLen.Feet / 2, RidgeOffset.Feet, RHt), "Roof", "2") With {.MWFRSComponent = "Roof"})
        ' Each hipped end is a triangle joining one ridge end to the two eave corners of that end
        ' wall; with defaults the ridge end at x = 12.5 meets corners at x = 50.
        Collection.Add(New ClsPanel("Roof_-X", "Triangle",
                                    New Point3D(-HipLen.Feet / 2, RidgeOffset.Feet, RHt),
                                    New Point3D(-L.Feet / 2, W.Feet / 2, OverhangHtWallPosY),
                                    New Point3D(-L.Feet / 2, -W.Feet / 2, OverhangHtWallNegY), "Roof", "3") With {.MWFRSComponent = "Roof"})

        Collection.Add(New ClsPanel("Roof_+X", "Triangle",
                                    New Point3D(HipLen.Feet / 2, RidgeOffset.Feet, RHt),
                                    New Point3D(L.Feet / 2, -W.Feet / 2, OverhangHtWallNegY),
                                    New Point3D(L.Feet / 2, W.Feet / 2, OverhangHtWallPosY), "Roof", "4") With {.MWFRSComponent = "Roof"})

        Return Collection
    End Function

    Private Function PanelsOverhang() As ClsPanel_Collection
        Dim Collection As New ClsPanel_Collection

        ' Each overhang's outer edge is lengthened by the widths of the two neighbouring
        ' overhangs, so the corner regions are covered; the inner edge lies on the wall line at
        ' the wall-top height.
        Collection.AddRange(Overhangs.NegX.CreatePanels(New Point3D(-L.Feet / 2 - OverhangNegX.Width, W.Feet / 2 + OverhangPosY.Width, OverhangHtEdgePosY),
                                                        New Point3D(-L.Feet / 2, W.Feet / 2, OverhangHtWallPosY),
                                                        New Point3D(-L.Feet / 2 - OverhangNegX.Width, -W.Feet / 2 - OverhangNegY.Width, OverhangHtEdgeNegY),
                                                        New Point3D(-L.Feet / 2, -W.Feet / 2, OverhangHtWallNegY), "Overhang", "7", True, "OH_-X"))

        Collection.AddRange(Overhangs.PosX.CreatePanels(New Point3D(L.Feet / 2 + OverhangPosX.Width, W.Feet / 2 + OverhangPosY.Width, OverhangHtEdgePosY),
                                                        New Point3D(L.Feet / 2, W.Feet / 2, OverhangHtWallPosY),
                                                        New Point3D(L.Feet / 2 + OverhangPosX.Width, -W.Feet / 2 - OverhangNegY.Width, OverhangHtEdgeNegY),
                                                        New Point3D(L.Feet / 2, -W.Feet / 2, OverhangHtWallNegY), "Overhang", "8", True, "OH_+X"))

        Collection.AddRange(Overhangs.NegY.CreatePanels(New Point3D(-L.Feet / 2 - OverhangNegX.Width, -W.Feet / 2 - OverhangNegY.Width, OverhangHtEdgeNegY),
                                                        New Point3D(L.Feet / 2 + OverhangPosX.Width, -W.Feet / 2 - OverhangNegY.Width, OverhangHtEdgeNegY),
                                                        New Point3D(-L.Feet / 2, -W.Feet / 2, OverhangHtWallNegY),
                                                        New Point3D(L.Feet / 2, -W.Feet / 2, OverhangHtWallNegY), "Overhang", "5", True, "OH_-Y"))

        Collection.AddRange(Overhangs.PosY.CreatePanels(New Point3D(L.Feet / 2 + OverhangPosX.Width, W.Feet / 2 + OverhangPosY.Width, OverhangHtEdgePosY),
                                                        New Point3D(-L.Feet / 2 - OverhangNegX.Width, W.Feet / 2 + OverhangPosY.Width, OverhangHtEdgePosY),
                                                        New Point3D(L.Feet / 2, W.Feet / 2, OverhangHtWallPosY),
                                                        New Point3D(-L.Feet / 2, W.Feet / 2, OverhangHtWallPosY), "Overhang", "6", True, "OH_+Y"))
        Return Collection
    End Function

    Public Function Generate_Panels_HipEnd() As ClsPanel_Collection
        Dim Collection As New ClsPanel_Collection

        ' Eave height is taken at the wall from the Y overhang when one exists, otherwise the
        ' plain eave height is used.
        Dim tEht As Double = If(Overhangs.Y Is Nothing, Eht, Overhangs.Y.HtAtWall(Eht, SlopeValue))
        Dim tRht As Double = RHt

        ' Each end is split into two triangles, one per side of the ridge, each given the half
        ' ridge length, half building length and a half width on one side.
        Collection.Add_Roof_Tri("Roof_-X-Y", tRht, tEht, HipLen.Feet / 2, L.Feet / 2, W.Feet / 2, 0)
        Collection.Add_Roof_Tri("Roof_-X+Y", tRht, tEht, HipLen.Feet / 2, L.Feet / 2, 0, W.Feet / 2)

        Collection.Add_Roof_Tri("Roof_+X-Y", tRht, tEht, HipLen.Feet / 2, L.Feet / 2, W.Feet / 2, 0)
        Collection.Add_Roof_Tri("Roof_+X+Y", tRht, tEht, HipLen.Feet / 2, L.Feet / 2, 0, W.Feet / 2)

        Return Collection
    End Function

#End Region
End Class

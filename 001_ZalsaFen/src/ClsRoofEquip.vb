' Models rooftop equipment as a box sitting on the roof of a rectangular building. Six length
' inputs drive it: building mean roof height, plan length and width, and equipment height, length
' and width, all read in feet. The constructor sets their defaults, and FileIO persists them with
' the same fallback values. Validate checks every dimension and then refreshes the 3D view. Panels
' and DimensionsEntities build geometry and dimension annotations from those values. The
' wind-direction methods pick which building plan dimension faces the wind.
Imports System.Windows
Imports devDept.Eyeshot
Imports devDept.Geometry
Imports ZalsaFen.EyeShotWind1
Imports ZalsaDex

<Serializable>
Public Class ClsRoofEquip
    Inherits ClsStructureBase
    Implements IUserInput, IStructure

    ''' <summary>
    ''' H is the value Ht reports and the elevation where the equipment box and its dimensions
    ''' start. Validate only requires it to be greater than zero.
    ''' </summary>
    Property H As New Units.Length(Me, NameOf(H), "Building Mean Roof Height",
                "Enter the mean roof height of the building, which must be <= 60 ft [18.3 m] in order to use this method.",
                PublicConst.Sign.Arbitrary,
                "H") With {.SetDefaultFeetMeters = True}

    Property L As New Units.Length(Me, NameOf(L), "Building length along ridge",
                "The length of the building along the ridge.  If it's a flat roof then it's arbitrary as to which plan dimension is considered the length and which is the width.",
                PublicConst.Sign.Arbitrary,
                "L") With {.SetDefaultFeetMeters = True}

    Property W As New Units.Length(Me, NameOf(W), "Building width normal to the ridge",
                "The width of the building normal to the ridge.  If it's a flat roof then it's arbitrary as to which plan dimension is considered the length and which is the width.",
                PublicConst.Sign.Arbitrary,
                "W") With {.SetDefaultFeetMeters = True}

    ''' <summary>
    ''' He is the equipment's own height. Panels adds it to H to get the top of the equipment, so 5
    ''' ft on a 20 ft roof puts the top at 25 ft.
    ''' </summary>
    Property He As New Units.Length(Me, NameOf(He), "Equipment Height",
                "The height of the roof top equipment.  This is the actual height of the equipment and not the height above grade.  For example, if the building has a mean roof height of 20 ft and the equipment is 5 ft tall then enter 5 ft.",
                PublicConst.Sign.Arbitrary,
                "He") With {.SetDefaultFeetMeters = True}

    Property Le As New Units.Length(Me, NameOf(Le), "Equipment length along ridge",
                "The length of the equipment parallel to the ridge.",
                PublicConst.Sign.Arbitrary,
                "Le") With {.SetDefaultFeetMeters = True}

    Property We As New Units.Length(Me, NameOf(We), "Equipment Width Normal to Ridge",
                "The width of the equipment normal to the ridge.",
                PublicConst.Sign.Arbitrary,
                "We") With {.SetDefaultFeetMeters = True}

    ''' <summary>
    ''' A direction matching "Normal to Ridge" returns the building length, 100 ft with defaults.
    ''' Any other direction returns the width, 50 ft.
    ''' </summary>
    Public Overrides Function B_WidthNormToWind(WindDirection As String) As Double
        If WindDirection.In("Normal to Ridge") Then
            Return L.Feet.Value
        Else
            Return W.Feet.Value
        End If
    End Function
    ''' <summary>
    ''' This is the mirror of B_WidthNormToWind. The width along the wind is whichever plan
    ''' dimension that function did not return.
    ''' </summary>
    Public Overrides Function L_WidthParToWind(WindDirection As String) As Double
        If WindDirection.In("Normal to Ridge") Then
            Return W.Feet.Value
        Else
            Return L.Feet.Value
        End If
    End Function
    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            ' The order here sets the order of the input entries, and Help passes the same list to
            ' the help builder.
            Return {HelpButtonUI, H, L, W, He, Le, We}
        End Get
    End Property
    Public Overrides ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection
        Get
            Dim Output As New ClsOutput_Collection
            Output.AddVideo("si-URsz0DS4")
            Return HelpBuilders.HelpBuilder.Standard(UIEntries, "Rooftop Equipment", "Rooftop Equipment", "", "Rooftop equipment is mechanical or other equipment which is mounted on the roof top of a building.", Output, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

    ''' <summary>
    ''' Each dimension must be greater than zero in feet. Global criteria are checked only when an
    ''' ASCE instance is loaded, and the view is redrawn only after these checks.
    ''' </summary>
    Public Overrides Sub Validate()
        H.Feet.ValueMeets(">", 0)
        L.Feet.ValueMeets(">", 0)
        W.Feet.ValueMeets(">", 0)
        He.Feet.ValueMeets(">", 0)
        Le.Feet.ValueMeets(">", 0)
        We.Feet.ValueMeets(">", 0)
        If MainMenuGlobal.ASCE IsNot Nothing Then MainMenuGlobal.ASCE.Settings.ValidateCriteria()
        UpdateEyeshot()
    End Sub

    ''' <summary>
    ''' These defaults match the fallback values passed to LineIO in FileIO.
    ''' </summary>
    Sub New()
        H.Feet.Value = 20
        W.Feet.Value = 50
        L.Feet.Value = 100
        He.Feet.Value = 5
        Le.Feet.Value = 10
        We.Feet.Value = 15

        Name = "Rooftop Equipment"
        TTip = MultiLine({"Equipment mounted on the rooftop of a building."})

        GridSelectItem = New GridSelectImageSettings With {
            .Text = Name,
            .ToolTip = TTip,
            .ImageSource = "/Resources/General/Wizard/Structures/RoofTopEquip.png"
            }

        Header = Name
        UpdateHelp(Name)

    End Sub

    Public Overrides Function GetLayers() As String()
        Dim layers() As String = {"Dimensions", "Wall", "Roof"}
        Return layers
    End Function
    Public Overrides Sub FileIO(prefix As String) Implements IStructure.FileIO

        ' Keys are the caller's prefix plus "RoofEquip." and a short name, so renaming one stops
        ' older saved values from loading for that dimension.
        prefix = prefix & "RoofEquip."
        H.Feet.LineIO(prefix & "h", 20)
        W.Feet.LineIO(prefix & "W", 50)
        L.Feet.LineIO(prefix & "L", 100)
        He.Feet.LineIO(prefix & "he", 5)
        We.Feet.LineIO(prefix & "We", 15)
        Le.Feet.LineIO(prefix & "Le", 10)

    End Sub

    Overloads Function InputEcho() As ClsOutput_Collection Implements IStructure.InputEcho
        Return InputEchoBuilder.Standard(Me)
    End Function
    ''' <summary>
    ''' Only the building mean roof height is reported and added to the output, not the equipment
    ''' top.
    ''' </summary>
    Public Overrides Function Ht(Optional Output As ClsOutput_Collection = Nothing) As Double Implements IStructure.Ht
        Output?.Add(H)
        Return H.Feet
    End Function
    Function Panels() As ClsPanel_Collection Implements IStructure.Panels
        Dim Output As New ClsPanel_Collection

        Dim Overhang As New ClsOverhang

        Dim Ht As Double
        Dim XLen As Double

        ' With defaults, Ht = 5 + 20 = 25 ft and XLen = 15 / 2 = 7.5 ft, so the equipment box is
        ' centred on the origin.
        Ht = He.Feet + H.Feet
        XLen = We.Feet / 2

        'Add walls
        Output.Add_Wall_Rect("Wall_-Y", XLen, Le.Feet / 2, Le.Feet / 2, Ht, 0)
        Output.Add_Wall_Rect("Wall_+Y", XLen, Le.Feet / 2, Le.Feet / 2, Ht, 0)

        'Wall End 1
        Output.Add_Wall_GabledEnd("Wall_-X", Overhang, Overhang, Le.Feet / 2, Ht, Ht, CDbl(We.Feet), -We.Feet / 2)

        'Wall End 2
        Output.Add_Wall_GabledEnd("Wall_+X", Overhang, Overhang, Le.Feet / 2, Ht, Ht, CDbl(We.Feet), -(We.Feet / 2))

        'Now do roof layers
        Output.Add_Roof_Trap("Roof_-Y", Ht, Ht, 0, -We.Feet / 2, Le.Feet / 2, Le.Feet / 2, Le.Feet / 2, Le.Feet / 2)
        ' Both eave heights are Ht, so the equipment roof is flat and split at zero width into
        ' halves spanning -7.5 to 0 and 0 to 7.5 ft with defaults.
        Output.Add_Roof_Trap("Roof_+Y", Ht, Ht, We.Feet / 2, 0, Le.Feet / 2, Le.Feet / 2, Le.Feet / 2, Le.Feet / 2)


        'Building
        XLen = W.Feet / 2
        ' XLen is reused for the building, now W / 2 = 25 ft with defaults, and the wall height is
        ' H rather than H + He.
        Output.Add_Wall_Rect("Wall_-Y", XLen, L.Feet / 2, L.Feet / 2, H.Feet, 0)
        Output.Add_Wall_Rect("Wall_+Y", XLen, L.Feet / 2, L.Feet / 2, H.Feet, 0)

        'Wall End 1
        Output.Add_Wall_GabledEnd("Wall_-X", Overhang, Overhang, L.Feet / 2, H.Feet, H.Feet, CDbl(W.Feet), -W.Feet / 2)

        'Wall End 2
        Output.Add_Wall_GabledEnd("Wall_+X", Overhang, Overhang, L.Feet / 2, H.Feet, H.Feet, CDbl(W.Feet), -(W.Feet / 2))

        'Now do roof layers
        Output.Add_Roof_Trap("Roof_-Y", H.Feet, H.Feet, 0, -W.Feet / 2, L.Feet / 2, L.Feet / 2, L.Feet / 2, L.Feet / 2)
        ' The building roof halves also have equal heights at H, giving a flat roof from -W/2 to
        ' W/2.
        Output.Add_Roof_Trap("Roof_+Y", H.Feet, H.Feet, W.Feet / 2, 0, L.Feet / 2, L.Feet / 2, L.Feet / 2, L.Feet / 2)

        Return Output
    End Function
    ''' <summary>
    ''' Building dimensions sit at ground level and at H. Equipment dimensions sit at elevation H,
    ''' with offsets pushed past the building's half-dimensions so their labels clear the building.
    ''' For example, the Le offset with defaults is -25 - 2.5 = -27.5 ft.
    ''' </summary>
    Public Overrides Function DimensionsEntities(TextSize As Double) As EntityList
        Dim Mini As New ClsEntityTransformation
        Dim Output As New EntityList
        Dim Pt1 As Point3D

        'Length
        Pt1 = New Point3D(-L.Feet / 2, -W.Feet / 2, 0)
        Output.Add(DimensionHorizontal.Create(Plane.XY, Pt1, New Point3D(L.Feet / 2, -W.Feet / 2, 0), L, Mini, TextSize, -L.Feet / 4, True, True, False), "Dimensions")
        Output.Add(DimensionHorizontal.Create(Plane.YX, New Point3D(L.Feet / 2, -W.Feet / 2, 0), New Point3D(L.Feet / 2, W.Feet / 2, 0), W, Mini, TextSize, W.Feet / 4, True, True, True), "Dimensions")
        Output.Add(DimensionVertical.Create(Plane.ZY, New Point3D(L.Feet / 2, W.Feet / 2, H.Feet), New Point3D(L.Feet / 2, W.Feet / 2, 0), H, Mini, TextSize, H.Feet / 4, True, True), "Dimensions")

        'Length
        Pt1 = New Point3D(-Le.Feet / 2, -We.Feet / 2, H.Feet)
        Output.Add(DimensionHorizontal.Create(Plane.XY, Pt1, New Point3D(Le.Feet / 2, -We.Feet / 2, H.Feet), Le, Mini, TextSize, -W.Feet / 2 - Le.Feet / 4, True, True, False), "Dimensions")
        Output.Add(DimensionHorizontal.Create(Plane.YX, New Point3D(Le.Feet / 2, -We.Feet / 2, H.Feet), New Point3D(Le.Feet / 2, We.Feet / 2, H.Feet), We, Mini, TextSize, L.Feet / 2 + We.Feet / 4, False, True, True), "Dimensions")
        Output.Add(DimensionVertical.Create(Plane.ZY, New Point3D(Le.Feet / 2, We.Feet / 2, H.Feet + He.Feet), New Point3D(Le.Feet / 2, We.Feet / 2, H.Feet), He, Mini, TextSize, W.Feet / 2 + He.Feet / 4, True, True), "Dimensions")

        Return Output


    End Function
    ''' <summary>
    ''' The list has one entry, the building mean roof height: 20 ft by default.
    ''' </summary>
    Function Struc_Elev_List() As IEnumerable(Of Double) Implements IStructure.Struc_Elev_List
        'List of all elevations that might have different WP values.
        Dim Vals(0) As Double
        Vals(0) = Ht()
        Return Vals

    End Function
End Class

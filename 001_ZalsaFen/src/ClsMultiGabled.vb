' Builds a multi-span gabled roof as identical modules set side by side along Y. The overall width
' W is not stored on its own but derived as the module count times the module width, and setting
' it writes the module width back and recomputes the slope. Panels builds one module centred on y
' = 0, clones it for each further module and then adds the two outer walls once.
' DimensionsEntities draws the length, module width, total width and heights.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Media
Imports ZalsaDex
Imports ZalsaDex.ValretroFunctions
Imports ZalsaDex.Units

<Serializable>
Public Class ClsMultiGabled
    Inherits ClsGabled
    Implements IUserInput

    Public Sub New()
        ' W is replaced by a Length whose value is computed: with Nmodule = 2 and Wmodule = 20 ft,
        ' W reads 40 ft. Setting W to 60 ft with two modules stores a 30 ft module width, then
        ' refreshes the slope and derives the pitch and slope angle from the eave height and
        ' WidthSlope. The entry is disabled for multi roofs, so it acts as a derived display value
        ' there.
        W = New Length(Me, "W", "Building Width",,, "W") With {.Col0Color = Brushes.LightCyan,
            .SetToolTip = Function(x As EnclosedRoofTypeBase) If(x.RoofTypeName.In({"MultiGabled", "Stepped"}), "The overall width of the building including all modules which is automatically calculated.", "Enter the width of the building, if there is a roof with a ridge then the width is the length perpendicular to the ridge."),
            .SetEnable = Function(x As EnclosedRoofTypeBase) Not x.IsMulti,
            .BaseOverrideGet = Function(x As ClsMultiGabled) x.Nmodule.All * x.Wmodule.Inches,
            .BaseOverrideSet = Sub(x As ClsMultiGabled, Value As Double)
                                   x.Wmodule.Inches.Value = Value / x.Nmodule.All
                                   x.SlopeUpdate(True, True)
                                   x._Pitch = PitchCalc(x.Eht, x.WidthSlope)
                                   x._SlopeValue = PitchToDeg(x._Pitch)
                               End Sub, .SetDefaultFeetMeters = True}
        Header = "MultiGabled Roof"
        RoofTypeName = "MultiGabled"
        ShowOverhang = True
        Nmodule.All.Value = 2
        Wmodule.Feet.Value = 20
    End Sub

    'MULTI specific
    Public Overrides Property W As Length
    ''' <summary>
    ''' The run of one slope is half a module, not half the building; a 20 ft module gives a 10 ft
    ''' run.
    ''' </summary>
    Protected Overrides ReadOnly Property WidthSlope As Double
        Get
            Return 0.5 * Wmodule.Feet
        End Get
    End Property

    Public Overrides ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection
        Get
            Return HelpBuilders.HelpBuilder.Standard(UIEntries, $"{RoofTypeName} Roof", $"{RoofTypeName} Roof", "", $"A Multi-span gabled roof is a building that is comprised of multiple gabled 'Modules'. Enter a single Module's dimensions and then the Number of modules ({Nmodule}, and then the modules are duplicated accordingly. You must have a minimume of 2 or more Modules in order to use this option. Each Module is assumed to be identical in dimension.",, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property
    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            Return (New Object() {HelpButtonUI, PitchUI, Slope, RHtUI, EhtUI,
            Nmodule, Wmodule, W, L,
            ParapetBtnUI, Aog, Vi, RiUI, Zi, Htover, HtmanUI, RAover, RAmanUI,
           UIEntriesTransFrames}).IEntries
        End Get
    End Property

    Public Overrides Function Panels() As ClsPanel_Collection
        Dim RetVal As New ClsPanel_Collection
        ' With a soffit overhang on the Y sides, the roof edge height is taken from the overhang
        ' at the wall; otherwise the eave height is used.
        Dim HtEaveEdge As Double = If(Overhangs.Y.OverhangType = "Soffit", Overhangs.Y.HtAtWall(Eht, SlopeValue), Eht)
        'Walls
        RetVal.Add_Wall_GabledEnd("Wall_-X", Overhangs, L.Feet / 2, RHt, Eht, Wmodule.Feet, 0)
        RetVal.Add_Wall_GabledEnd("Wall_+X", Overhangs, L.Feet / 2, RHt, Eht, Wmodule.Feet, 0)

        'Roof
        RetVal.Add_Roof_Trap("Roof_-Y", RHt, HtEaveEdge, 0, -Wmodule.Feet / 2, L.Feet / 2, L.Feet / 2, L.Feet / 2, L.Feet / 2)
        RetVal.Add_Roof_Trap("Roof_+Y", RHt, HtEaveEdge, 0, Wmodule.Feet / 2, L.Feet / 2, L.Feet / 2, L.Feet / 2, L.Feet / 2)

        'Parapet
        RetVal.Add(Parapet.Generate_Panels("Gabled", Eht, RHt, Wmodule.Feet, L.Feet))

        'MULTI MODULES
        'Duplicate the module X times based on the Number of modules
        Dim ModuleClone = RetVal.Clone
        ' The snapshot ModuleClone is taken before the loop and cloned again on each pass, so each
        ' copy holds only the first module and is moved once by i module widths. With Nmodule = 3
        ' and Wmodule = 20, copies sit at +20 and +40 ft; with Nmodule = 1 the loop does not run.
        For i As Double = 1 To Nmodule.All - 1 'If the Number Of modules is 2, then only one clone Is needed
            Dim NewModule = ModuleClone.Clone
            NewModule.Move(0, i * Wmodule.Feet, 0)
            RetVal.Add(NewModule)
        Next

        'Back wall
        RetVal.Add_Wall_Rect("Wall_-Y", Wmodule.Feet / 2, L.Feet / 2, L.Feet / 2, Eht, 0)
        RetVal.Add_Wall_Rect("Wall_+Y", W.Feet - Wmodule.Feet / 2, L.Feet / 2, L.Feet / 2, Eht, 0)

        'ELEVATED STRUCTURE
        PanelsElevated(RetVal)

        Return RetVal
    End Function
    Public Overrides Function DimensionsEntities(TextSize As Double) As devDept.Eyeshot.EntityList
        Dim RetVal As New devDept.Eyeshot.EntityList
        Try
            Dim EntityTransformation As New ZalsaDex.ClsEntityTransformation
            Dim ValueText As String
            Dim LabelText As String

            ValueText = ""
            LabelText = $"Wmodule"
            ' The elevation, eave and ridge heights come from ASCE.Standard.Building rather than
            ' from this instance; the local RHt hides the class property for the rest of this
            ' block.
            Dim Helev As Length = ASCE.Standard.Building.Helev
            'Length (perpendicular to the ridge)
            RetVal.Add(DimensionHorizontal.Create(devDept.Geometry.Plane.XY,
                                              New devDept.Geometry.Point3D(-L.Feet / 2, -Wmodule.Feet / 2, Helev),
                                              New devDept.Geometry.Point3D(L.Feet / 2, -Wmodule.Feet / 2, Helev),
                                              L,
                                              PublicUnits.Unit.Length.Ft_m_3places,
                                              ValueText,
                                              EntityTransformation, TextSz:=TextSize, TextLoc:=-0.25 * W.Feet),
                  "Dimensions")

            'Left Width 
            RetVal.Add(DimensionHorizontal.Create(devDept.Geometry.Plane.YX,
                                                     New devDept.Geometry.Point3D(L.Feet / 2, -Wmodule.Feet / 2, Helev),
                                                  New devDept.Geometry.Point3D(L.Feet / 2, Wmodule.Feet / 2, Helev),
                                              Wmodule.Feet,
                                              PublicUnits.Unit.Length.Ft_m_3places, LabelText, EntityTransformation, TextSz:=TextSize, TextLoc:=0.2 * L.Feet),
                                              "Dimensions")
            'Total Width
            RetVal.Add(DimensionHorizontal.Create(devDept.Geometry.Plane.YX,
                                                     New devDept.Geometry.Point3D(L.Feet / 2, -Wmodule.Feet / 2, Helev),
                                                  New devDept.Geometry.Point3D(L.Feet / 2, +W.Feet - Wmodule.Feet / 2, Helev),
                                              W,
                                                  EntityTransformation, TextSz:=TextSize, TextLoc:=0.4 * L.Feet),
                                              "Dimensions")

            'EHt (LeftHt)
            Dim LeftHt = ASCE.Standard.Building.EHt,
            RHt = ASCE.Standard.Building.RHt
            RetVal.Add(DimensionVertical.Create(devDept.Geometry.Plane.ZY,
                                                     New devDept.Geometry.Point3D(L.Feet / 2, Wmodule.Feet / 2, Helev),
                                                  New devDept.Geometry.Point3D(L.Feet / 2, Wmodule.Feet / 2, Helev + LeftHt),
                                                  LeftHt, PublicUnits.Unit.Length.Ft_m_3places, "EHt",
                                                  EntityTransformation, TextSz:=TextSize, TextLoc:=0.3 * Wmodule.Feet),
                                                  "Dimensions")
            ' The ridge height dimension is only drawn when it is above the eave height, and the
            ' Helev dimension only for an elevated building.
            If LeftHt < RHt Then
                RetVal.Add(DimensionVertical.Create(devDept.Geometry.Plane.ZY,
                                                     New devDept.Geometry.Point3D(L.Feet / 2, -Wmodule.Feet / 2, Helev),
                                                      New devDept.Geometry.Point3D(L.Feet / 2, 0, Helev + RHt),
                                                     RHt, PublicUnits.Unit.Length.Ft_m_3places, "RHt",
                                                     EntityTransformation, TextSz:=TextSize, TextLoc:=-0.5 * Wmodule.Feet),
                                                  "Dimensions")
            End If
            'Helev
            If Helev > 0 Then
                RetVal.Add(DimensionVertical.Create(devDept.Geometry.Plane.ZY,
                                                     New devDept.Geometry.Point3D(L.Feet / 2, Wmodule.Feet / 2, 0),
                                                  New devDept.Geometry.Point3D(L.Feet / 2, Wmodule.Feet / 2, Helev),
                                              Helev, PublicUnits.Unit.Length.Ft_m_3places, "Helev",
                                              EntityTransformation, TextSz:=TextSize, TextLoc:=0.15 * Wmodule.Feet),
                                              "Dimensions")
            End If

        Catch ex As Exception
            ' Any failure ends the drawing early; the dimensions added so far are still returned,
            ' and only a master user breaks into the debugger.
            If Valretro_ApplicationInfo.IsValretroMasterUser Then
                Stop
            End If
        End Try

        Return RetVal
    End Function

End Class

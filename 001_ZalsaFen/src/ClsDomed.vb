' Models a building made of a cylinder with a dome on top as a roof type. Three lengths drive
' everything: cylinder diameter, cylinder height and dome height. Heights, slope, plan dimensions
' and panels are all derived from them, and nothing derived is stored. Panels rebuilds the
' geometry on each call, and the Cp methods walk the roof panels from it, taking each coefficient
' from a delegate the caller passes in. Validate checks the dimension limits and then refreshes
' the UI, 3D view and settings, with DisableValidation blocking re-entry while it runs.
Imports System.Math
Imports System.Windows.Media
Imports ZalsaDex
Imports devDept.Geometry
Imports devDept.Eyeshot.Entities
Imports ZalsaDex.Extensions
Imports ZalsaDex.FileIO
Imports ZalsaDex.Generic
Imports ZalsaDex.LibSupport
Imports ZalsaDex.PublicConst
Imports ZalsaDex.PublicTools
Imports ZalsaDex.PublicUnits
Imports ZalsaDex.Tools
Imports ZalsaDex.Units
Imports HelpBuilder = ZalsaDex.HelpBuilders.HelpBuilder
Imports IEntry = ZalsaDex.IEntry
Imports UIEntry = ZalsaDex.UIEntry

<Serializable()> Public Class ClsDomed
    Inherits EnclosedRoofTypeBase
    Implements IUserInput


    ''' <summary>
    ''' Outer Cylinder Diameter (ft)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Cyl_Dia As Length

    Public Overrides Property W As Length

    Public Property Cyl_Ht As Length

    Public Property D_Ht As Length

    ''' <summary>
    ''' The total height is the cylinder plus the dome. The setter keeps Cyl_Ht fixed and gives the
    ''' rest to the dome: with Cyl_Ht 10, setting 25 makes D_Ht 15.
    ''' </summary>
    Public Overrides Property RHt As Double
        Get
            Return Cyl_Ht.Feet + D_Ht.Feet
        End Get
        Set(value As Double)
            D_Ht.Feet.Value = value - Cyl_Ht.Feet
        End Set
    End Property

    ''' <summary>
    ''' The eave is the top of the cylinder. Assigned values are ignored, so the eave height changes
    ''' only through Cyl_Ht.
    ''' </summary>
    Public Overrides Property Eht As Double
        Get
            Return Cyl_Ht.Feet
        End Get
        Set(value As Double)

        End Set
    End Property

    ''' <summary>
    ''' The plan is a circle, so its only horizontal dimension is the diameter.
    ''' </summary>
    Public Overrides ReadOnly Property Least_Hor_Dim As Double
        Get
            Return Cyl_Dia.Feet
        End Get
    End Property

    ''' <summary>
    ''' A dome carries no overhangs. Each get returns a new collection built with the parameterless
    ''' constructor, and assigned values are dropped, including the one set in the constructor.
    ''' </summary>
    Public Overrides Property Overhangs As ClsOverhang_Collection
        Get
            Return New ClsOverhang_Collection()
        End Get
        Set(value As ClsOverhang_Collection)

        End Set
    End Property

    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            ' The three dome dimensions come right after the help button, followed by the entries
            ' shared with other roof types.
            Return New IEntry() {HelpButtonUI, Cyl_Dia, Cyl_Ht, D_Ht, Aog, Vi, RiUI, Zi, Htover, HtmanUI, RAover, RAmanUI}
        End Get
    End Property

    Public Overrides ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection
        Get
            Return HelpBuilder.Standard(UIEntries, "Dome Roof", "Dome Roof", "", "A domed roof structure is has a cylindrical base with a domed roof supported on top of the cylinder. ", Nothing, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

    ''' <summary>
    ''' Creates the three dimension entries, switches off width, slope, eave-height and ridge-height
    ''' checks that do not fit dome geometry, and seeds defaults of 20 ft diameter and 10 ft for
    ''' both heights. Those defaults give RHt 20 and a 45° slope.
    ''' </summary>
    Public Sub New()


        Cyl_Dia = New Length(Me, NameOf(Cyl_Dia), "Cylinder Outer Diameter", "Enter the outer diameter of the cylindrical base of the structure.") With {
                .Col0Color = Brushes.Bisque,
                .SetDefaultFeetMeters = True}
        W = New Length(Me, NameOf(W), "Building Width")
        Cyl_Ht = New Length(Me, NameOf(Cyl_Ht), "Cylinder Height", "Enter the height of the cylindrical base from the bottom to the top, just below the start of the dome.") With {
                .Col0Color = Brushes.Bisque,
                .SetDefaultFeetMeters = True}
        D_Ht = New Length(Me, NameOf(D_Ht), "Dome Height", "The height of the dome from the base of the dome to the top of the dome.") With {
                .Col0Color = Brushes.Bisque,
                .SetDefaultFeetMeters = True}


        Header = "Domed Roof"
        RoofTypeName = "Domed"
        Overhangs = New ClsOverhang_Collection("Domed")

        With L
            W_Validation = False
            .Feet.Value = 0
        End With
        Slope_Validation = False
        RHt_Validation = False

        ' These write through the backing fields of the auto-properties, which hold the same
        ' Length objects created above.
        _Cyl_Dia.Feet.Value = 20
        _Cyl_Ht.Feet.Value = 10
        _D_Ht.Feet.Value = 10
        RE = "Ridge"

        With L
            W_Validation = False
            .Feet.Value = 0
        End With
        Slope_Validation = False
        EHt_Validation = False
        RHt_Validation = False


        DisableValidation = False
    End Sub

    ''' <summary>
    ''' For wind parallel to the ridge, the whole set of roof panels goes to the parallel-ridge
    ''' delegate in one call tagged "B".
    ''' </summary>
    Public Overrides Function Cp_Roof_ParRidge(ByVal WindDirection As String, ByVal determineRoofCpParRidge As EnclosedRoofDelegate.DelegateDetermineRoofCpParRidge, ByVal determineRoofCpNormRidge As EnclosedRoofDelegate.DelegateDetermineRoofCpNormRidge, ByVal determineWallCpWindward As EnclosedRoofDelegate.DelegateDetermineWallCpWindward, Optional ByVal IsFloor As Boolean = False) As ClsCp_Roof_Collection
        Return determineRoofCpParRidge("Roof", "Roof", "B", Panels.Find_Panels("Roof", 0, 0))
    End Function
    ''' <summary>
    ''' For wind normal to the ridge, each roof panel gets its own Load Case A coefficient from
    ''' Determine_Dome_Cp.
    ''' </summary>
    Public Overrides Function Cp_Roof_NormRidge(ByVal WindDirection As String, ByVal determineRoofCpNormRidge As EnclosedRoofDelegate.DelegateDetermineRoofCpNormRidge, ByVal determineRoofCpParRidge As EnclosedRoofDelegate.DelegateDetermineRoofCpParRidge, ByVal determineWallCpWindward As EnclosedRoofDelegate.DelegateDetermineWallCpWindward) As ClsCp_Roof_Collection
        Return Determine_Dome_Cp("A", determineRoofCpNormRidge)
    End Function

    ''' <summary>
    ''' Returns the angle in degrees from the dome rise over the cylinder radius. With D_Ht 10 and
    ''' Cyl_Dia 20 this is atan(10/10) = 45°. Validate flags D_Ht above half the diameter, so valid
    ''' input stays at or below 45°. Assigned values are ignored.
    ''' </summary>
    Public Overrides Property SlopeValue As Double
        Get
            Dim A As Double
            A = Math.Atan(D_Ht.Feet / (0.5 * Cyl_Dia.Feet))
            Return A * 180 / Math.PI
        End Get
        Set(value As Double)

        End Set
    End Property
    ''' <summary>
    ''' Finds the roof panels and asks the delegate for a coefficient at each panel's midpoint. Case
    ''' B passes the midpoint's Y and Z; any other case label, compared without regard to case, is
    ''' treated as Load Case A and passes Y with a height of 0. Each panel gets its own one-panel
    ''' collection and entry, with the same Cp in both coefficient slots.
    ''' </summary>
    Private Function Determine_Dome_Cp(ByVal LoadCase As String, ByVal determineRoofCpNormRidge As EnclosedRoofDelegate.DelegateDetermineRoofCpNormRidge) As ClsCp_Roof_Collection
        Dim RoofPanels As ClsPanel_Collection
        Dim CpRoofColl As New ClsCp_Roof_Collection("Normal to Ridge")
        Dim Cp_Roof As Double
        RoofPanels = Panels.Find_Panels("Roof")
        For Each p As ClsPanel In RoofPanels
            Dim PanelCol As ClsPanel_Collection

            Dim X As Point3D = p.MidPoint()


            If UCase(LoadCase) = "B" Then
                Cp_Roof = determineRoofCpNormRidge("Load Case B", SlopeValue, X.Y, X.Z)
            Else
                Cp_Roof = determineRoofCpNormRidge("Load Case A", SlopeValue, X.Y, 0)
            End If

            PanelCol = New ClsPanel_Collection
            PanelCol.Add(p)
            CpRoofColl.Add_Norm("Roof", "Roof", 0, 0, Cp_Roof, Cp_Roof, PanelCol)


        Next
        Return CpRoofColl

    End Function

    ''' <summary>
    ''' Handles the fields shared by all roof types first, then the three dome lengths in feet. The
    ''' second arguments are the same 20/10/10 values the constructor uses.
    ''' </summary>
    Public Overrides Sub FileIO(prefix As String)
        FileIOAllRoofTypes(prefix)
        _Cyl_Dia.Feet.LineIO(prefix & "Cylinder_Dia", 20.0)
        _Cyl_Ht.Feet.LineIO(prefix & "Cylinder_Ht", 10.0)
        _D_Ht.Feet.LineIO(prefix & "Dome_Ht", 10.0)

    End Sub
    ''' <summary>
    ''' DisableValidation is set for the whole body because raising change notifications and
    ''' refreshing windows below can call back into Validate. Errors are cleared first, so only the
    ''' problems found on this pass stay shown.
    ''' </summary>
    Public Overrides Sub Validate()
        If DisableValidation Then Exit Sub

        DisableValidation = True
        ClearErrorsAll()

        'Partially Enclosed Code Requirements
        'Zi corresponds to the height limit below which No reduction is allowed.

        D_Ht.Feet.ValueMeets(">", 0)
        ' The dome may rise at most one radius. For example, Cyl_Dia 20 with D_Ht 12 exceeds 10,
        ' so both fields get errors, quoting the limits 10 and 24.
        If D_Ht.Feet > Cyl_Dia.Feet * 0.5 Then
            D_Ht.AddError("Must be <= 0.5*Cyl_Dia (" & Unit.Length.Ft_m_3places.SendStrToForm(0.5 * Cyl_Dia.Feet) & ")")
            Cyl_Dia.AddError("Must be >= 2*D_Ht (" & Unit.Length.Ft_m_3places.SendStrToForm(2 * D_Ht.Feet) & ")")
        End If

        ' Any Nothing in the null-conditional chain makes the result Nothing, which is not True,
        ' so the Zi check runs only when a building is present and partially enclosed.
        If ASCE?.Standard?.ActiveBuilding?.BuildingType.In("Partially Enclosed") = True Then
            Zi.Inches.ValueMeets(">", 0, "This should be above 0, if 0 is used then the calculations will be based upon the mean roof height of the building (h)")

            Zi.RaisePropertyChanged()
        End If

        Cyl_Dia.Feet.ValueMeets(">", 0)

        ' After the checks, the height and roof-area overrides and the rest of the UI are
        ' refreshed, then the 3D view, the C&C diagram, the settings criteria and the tab colour.
        RaisePropertyChanged(NameOf(HtmanUI))
        Htover.RaisePropertyChanged()
        RAover.RaisePropertyChanged()
        RaisePropertyChanged(NameOf(RAmanUI))
        RaisePropertyChanged(NameOf(RiUI))
        Me.RaisePropertyChangedAll()

        EyeShotWind1.UpdateEyeshot()
        MainMenuGlobal.MainWindowCCDiagramUpdate()
        ASCE?.Settings.ValidateCriteria()
        ASCE?.CCSettings.Validate()
        MainWindowMaster?.UpdateTabColor()

        DisableValidation = False

    End Sub


    Public Overrides Function Panels() As ClsPanel_Collection
        Dim PanelCol As New ClsPanel_Collection
        PanelCol.Add_Domed(Cyl_Dia.Feet, D_Ht.Feet, Cyl_Ht.Feet, True)
        Return PanelCol
    End Function

    ''' <summary>
    ''' Reads its dimensions from the current roof type and building through ASCE.Standard, not from
    ''' this instance. When this dome is current, both plan sizes equal the diameter. The diameter
    ''' is drawn across Y and the eave height at x = L/2. The ridge-height dimension, from the base
    ''' edge to the apex above the origin, is added only when the eave is below the ridge, which
    ''' means a nonzero dome. Offsets are 0.6 of the plan size, on opposite sides for the two
    ''' vertical dimensions.
    ''' </summary>
    Public Overrides Function DimensionsEntities(TextSize As Double) As devDept.Eyeshot.EntityList
        Dim ents As New devDept.Eyeshot.EntityList
        Dim ETrans = New ClsEntityTransformation

        Dim Length_Of_Ridge, width_norm_to_ridge As Double
        Length_Of_Ridge = ASCE.Standard.Building.CurrentRoofType.Length_Of_Ridge
        width_norm_to_ridge = ASCE.Standard.Building.CurrentRoofType.WidthNorm_To_Ridge
        ents.Add(DimensionHorizontal.Create(Plane.YX, New Point3D(0, -width_norm_to_ridge / 2, 0), New Point3D(0, width_norm_to_ridge / 2, 0), Cyl_Dia.Feet, Unit.Length.Ft_m_3places, "Cyl_Dia", ETrans, TextSize, 0.6 * Length_Of_Ridge), "Dimensions")

        Dim EHt_, RHt_ As Double
        EHt_ = ASCE.Standard.Building.EHt
        RHt_ = ASCE.Standard.Building.RHt
        ents.Add(DimensionVertical.Create(Plane.ZY, New Point3D(Length_Of_Ridge / 2, 0, 0), New Point3D(Length_Of_Ridge / 2, 0, EHt_), EHt_, Unit.Length.Ft_m_3places, "EHt", ETrans, TextSize, 0.6 * width_norm_to_ridge), "Dimensions")

        If EHt_ < RHt_ Then
            ents.Add(DimensionVertical.Create(Plane.ZY, New Point3D(Length_Of_Ridge / 2, -width_norm_to_ridge / 2, 0), New Point3D(0, 0, RHt_), RHt_, Unit.Length.Ft_m_3places, "RHt", ETrans, TextSize, -0.6 * width_norm_to_ridge), "Dimensions")
        End If
        Return ents
    End Function

    ''' <summary>
    ''' L and B are both the diameter, whatever the wind direction.
    ''' </summary>
    Public Overrides Function L_WidthParToWind(Wind_Direction As String) As Parameter
        Return New Parameter(Cyl_Dia.Feet, "L", "Cylinder Diameter", Unit.Length.Ft_m_3places)
    End Function

    Public Overrides Function B_WidthNormToWind(Wind_Direction As String) As Parameter
        Return New Parameter(Cyl_Dia.Feet, "B", "Cylinder Diameter", Unit.Length.Ft_m_3places)
    End Function

    ''' <summary>
    ''' A circular plan has no real ridge, so both ridge-based plan sizes report the diameter.
    ''' </summary>
    Public Overrides Function Length_Of_Ridge() As Double
        Return Cyl_Dia.Feet
    End Function
    Public Overrides Function WidthNorm_To_Ridge() As Double
        Return Cyl_Dia.Feet
    End Function

    ''' <summary>
    ''' Clears the shared MWFRS collection and adds two entries, Load Case A normal to the ridge and
    ''' Load Case B parallel to it. Both use the diameter for the two plan sizes, the current slope,
    ''' mean height and roof area, and share one ClsMWFRSDomed built from the dome dimensions.
    ''' </summary>
    Public Overrides Sub CreateMWFRSCh27Pt1Col()

        Dim MWFRSDomed As New ClsMWFRSDomed(D_Ht.Feet, Cyl_Dia.Feet, Cyl_Ht.Feet)

        With ASCE.Standard.MWFRSCh27Pt1Col
            .ClearItems()
            .Add("MWFRS Domed Building (Load Case A)", SlopeValue, Cyl_Dia.Feet, Cyl_Dia.Feet, Ht(Nothing), RoofArea.SquareFeet, "Normal to Ridge", Building, WallElevations(Ht(Nothing)), MWFRSDomed)
            .Add("MWFRS Domed Building (Load Case B)", SlopeValue, Cyl_Dia.Feet, Cyl_Dia.Feet, Ht(Nothing), RoofArea.SquareFeet, "Parallel to Ridge", Building, WallElevations(Ht(Nothing)), MWFRSDomed)
        End With
    End Sub

End Class

' Full roof-type contract covering geometry, dimensions and slopes. It also covers building,
' overhang, wall, elevated and substructure panels, heights, elevated and arch data, module and
' area values, and Cp for wind parallel and normal to the ridge. The Cp methods take their
' coefficient lookups as EnclosedRoofDelegate callbacks, so the caller chooses each lookup. Panel
' methods return ClsPanel_Collection objects, which WallPanels and PanelsElevated take in.
Imports System.Collections.Generic
Imports devDept.Geometry
Imports devDept.Eyeshot.Entities
Imports ZalsaDex
Imports ZalsaDex.Units
Imports System.Windows.Media
Public Interface IRoofTypeBase
    Inherits IRoofBase

    'Properties, subs and functions
    Property RoofTypeName As String
    Property Overhangs As ClsOverhang_Collection
    Property Parapet As ClsParapet
    ReadOnly Property KeyDiagram As ImageSource
    Property W_Var As String
    Property L_Var As String
    Property SlopeValue As Double
    Property Slope As Angular
    ''' <summary>
    ''' SlopeCC is a function apart from the settable Slope and SlopeValue; it returns an Angular.
    ''' </summary>
    Function SlopeCC() As Angular
    Property CurrentMWFRSRef As RefEntry
    Function DimensionsEntities(TextSize As Double) As devDept.Eyeshot.EntityList
    Function InputEcho() As ClsOutput_Collection
    ''' <summary>
    ''' Unlike IStructureBase, these two return a Parameter rather than a Double.
    ''' </summary>
    Function L_WidthParToWind(Wind_Direction As String) As Parameter
    Function B_WidthNormToWind(Wind_Direction As String) As Parameter
    ''' <summary>
    ''' Output is optional and defaults to Nothing.
    ''' </summary>
    Function Ht(Optional Output As ClsOutput_Collection = Nothing) As Double
    Function HtAboveGrade() As Length
    Function GetLayers() As String()
    Function Struc_Elev_List() As IEnumerable(Of Double)
    Function Panels() As ClsPanel_Collection
    Function OHPanels() As ClsPanel_Collection
    ''' <summary>
    ''' Takes a panel set, a wind direction, Zmax and Zmin bounds, and parapet and substructure
    ''' flags.
    ''' </summary>
    Function WallPanels(Panels1 As ClsPanel_Collection,
                        WindDirection As String,
                        Zmax As Double,
                        Zmin As Double,
                        IsParapet As Boolean, IsSubStruc As Boolean) As ClsWallPanels
    ''' <summary>
    ''' PanelsBuilding is ByRef, so the implementation may replace the caller's collection, not only
    ''' change its contents.
    ''' </summary>
    Sub PanelsElevated(ByRef PanelsBuilding As ClsPanel_Collection)
    Function PanelsSubstructure() As ClsPanel_Collection
    ReadOnly Property Least_Hor_Dim As Double
    Function Dist_Windward_Edge_To_Centroid(WindDirection As String, Panel As ClsPanel) As Double
    ''' <summary>
    ''' Takes all three EnclosedRoofDelegate callbacks; IsFloor is optional and defaults to False.
    ''' </summary>
    Function Cp_Roof_ParRidge(WindDirection As String,
                              determineRoofCpParRidge As EnclosedRoofDelegate.DelegateDetermineRoofCpParRidge,
                              determineRoofCpNormRidge As EnclosedRoofDelegate.DelegateDetermineRoofCpNormRidge,
                              determineWallCpWindward As EnclosedRoofDelegate.DelegateDetermineWallCpWindward,
                              Optional IsFloor As Boolean = False) As ClsCp_Roof_Collection

    ''' <summary>
    ''' Takes the same three callbacks as Cp_Roof_ParRidge, but with the roof-normal one first and
    ''' no IsFloor, so positional callers must match this order.
    ''' </summary>
    Function Cp_Roof_NormRidge(WindDirection As String,
                               determineRoofCpNormRidge As EnclosedRoofDelegate.DelegateDetermineRoofCpNormRidge,
                               determineRoofCpParRidge As EnclosedRoofDelegate.DelegateDetermineRoofCpParRidge,
                               determineWallCpWindward As EnclosedRoofDelegate.DelegateDetermineWallCpWindward) As ClsCp_Roof_Collection
    Sub CreateMWFRSCh27Pt1Col()
    ReadOnly Property RoofArea As Area
    ReadOnly Property Zi As Length
    Property Eht As Double
    Property RHt As Double
    Property Htman As Double
    ''' <summary>
    ''' Htover, IsCustomRoofUnits and GCPiOverride use the Units.Boolean wrapper, unlike IsElevated,
    ''' which is a plain Boolean.
    ''' </summary>
    Property Htover As Units.Boolean
    Function HtWall(WindDirection As String) As Double
    Function Length_Of_Ridge() As Double
    Function WidthNorm_To_Ridge() As Double
    Property W As Length
    Property L As Length
    Property RidgeOffset As Length
    Property IsCustomRoofUnits As Units.Boolean
    Function IsCustomRoof() As Boolean
    Function IsCustomOverhangVisible() As Boolean
    ReadOnly Property ArchRiseToSpan As Double
    ReadOnly Property ArchElevated As Boolean
    Property IsElevated As Boolean
    Function ElevatedType() As Units.String
    ''' <summary>
    ''' Helev returns a Length, while Helev_Value is a settable Double.
    ''' </summary>
    Function Helev() As Length
    Property Helev_Value() As Double
    Function Nx() As Units.Integer
    Function Ny() As Units.Integer
    Function Wx() As Length
    Function Wy() As Length
    Property Ap As Area
    Property Apxz As Area
    Property Apyz As Area
    Property Asxz As Area
    Property Asyz As Area
    Property Nmodule As Units.Integer
    Property Wmodule As Length
    Property GCPiMan As Double
    Property GCPiOverride As Units.Boolean
    Function Xroof() As Units.Length
    Function Yroof() As Units.Length
    Function RoofCenter() As Point2D

End Interface

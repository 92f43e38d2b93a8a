' Contract for a component-and-cladding analysis. It holds the chosen CC type and basis, the
' method collection and the zone list, and it builds output tables. It also exposes one typed
' accessor per CC part, plus figure lookups. Callers pick a basis through CCBasis and reach the
' matching part through its accessor, such as CCLowRise or CCOpen. CCAppurtenance and
' CCCanopyAlternate share the ICC_Appurtenance type.
Imports ZalsaDex
Imports System.Collections.Generic
Imports System.Drawing

Public Interface ICCAnalysis
    'CC
    Property CCType As String
    ''' <summary>
    ''' Read-only here, while CCType beside it is settable.
    ''' </summary>
    ReadOnly Property CCBasis As CCBases
    Function CCTypeAppurtenance() As String
    Property MethodsCC As ClsMethodCollection

    Function BuildTables() As ClsOutput_Collection
    Property ZoneList As List(Of String)
    Function ValidZoneList() As List(Of String)
    ''' <summary>
    ''' Unlike ValidZoneList, this takes the wind standard in use.
    ''' </summary>
    Function List_Zones(Standard As IWindStandard) As List(Of String)
    Sub RefreshCC()
    Function ListZonesAll() As IEnumerable(Of String)
    Sub FileIO(prefix As String)
    Function TableOverhang(Incl_Background_Calcs As Boolean, RoofLoc As String, _CCPartNo As Integer) As ClsOutput_Collection
    Function BuildTableParapet(UseSimplifiedMethod As Boolean) As ClsOutput_Collection
    Function UseElevationOnWalls() As Boolean

    'Parts within CC's
    ReadOnly Property CCLowRise() As ICC_LowRise
    ReadOnly Property CCLowRiseSimplified() As ICC_LowRiseSimplified
    ReadOnly Property CCHiRise() As ICC_HiRise
    ReadOnly Property CCHiRiseSpecial() As ICC_HiRiseSpecial
    ReadOnly Property CCHiRiseSimplified() As ICC_HiRiseSimplified
    ReadOnly Property CCOpen() As ICC_Open
    ReadOnly Property CCAppurtenance() As ICC_Appurtenance
    ReadOnly Property CCCanopyAlternate() As ICC_Appurtenance
    ReadOnly Property CCOther() As ICC_Other

    'Figures
    Function GetZones() As IEnumerable(Of String)
    Function CC_Image() As Image
    Function GetFigure(zone As String) As CCFigureBase
    Function GetFigureMain() As CCFigureBase
    Function GetFigureResults(ByVal zone As String) As IEnumerable(Of String)
End Interface
